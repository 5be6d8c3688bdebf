' Draws the on-screen quest tracker and the event panels tied to certain maps, and handles clicks
' on the tracker. DrawUI_QuestLog lists up to six tracked quests from QuestLog, where each entry
' is an index into PlayerQuest. It paints an objective green once its goal is met, and it drops
' finished or emptied entries from QuestLog while drawing. Input_QuestLogMenu hit-tests the same
' rows in screen coordinates, so its offsets must stay in step with the drawing. Clicking a quest
' name selects that quest in the quest book, and clicking its icon stops tracking it and saves the
' list. Button 50, the header, toggles minimized mode.
Imports ORPGCore.Enumerations
Module modUI_QuestLog
    Public MySoccerScore As Integer
    Public MapRankTimer As Integer = 60

    Public Sub DrawUI_QuestLog()
        Dim bgColor As SFML.Graphics.Color = dfColor
        Dim xL As Integer
        Dim x2 As Integer, xN As Integer, xN2 As Integer
        Dim textQuest As String
        Dim qObjetive As String
        Dim objCount As Integer
        Dim slotLength As Integer, fadeLength As Integer
        Dim minY As Integer
        Dim HasQuest As Boolean
        Dim i As Integer


        Try
            ' Everything below is drawn in the quest log's own view. Because the catch swallows
            ' errors, the view is switched back after the Try block even when an exception occurs.
            SetGameView(True, GetScreenView(UIEnum.QUESTLOG))
            Dim window As GUIWindowRec = GUIWindow(UIEnum.QUESTLOG)
            ' x2 is the left edge and xL the top edge. For a zoomed window both are divided by
            ' ScreenZoom to get view units.
            x2 = GetUIPos(UIEnum.QUESTLOG, False).x
            xL = GetUIPos(UIEnum.QUESTLOG, False).y
            If window.Zoom Then
                x2 /= ScreenZoom
                xL /= ScreenZoom
            End If

            ' Without the minimap the tracker moves up 133 pixels into the space it leaves.
            xL -= IIf(CanShowMinimap(), 0, 133)

            slotLength = Tex_UI(UITexture.miscUI3).graphic.Texture.Size.X
            fadeLength = Tex_UI(UITexture.miscUI3).graphic.Texture.Size.Y

            ' With no list, or on a demo server, the tracker is not drawn. The map panels further
            ' down are still drawn.
            If IsNothing(QuestLog) Or ServerOption.Demo Then

            Else

                ' With an empty list, only the header button is drawn, and it stays the target for
                ' minimizing.
                If QuestLog.Count > 0 Then
                    Dim minimize As Integer
                    ' Minimized mode makes the header 2 pixels shorter and skips the quest rows.
                    If MinimizeQuestLog Then
                        minimize = 2
                    Else
                        minimize = 0
                    End If


                    'Bg Quest Log
                    RenderTexture(Tex_UI(UITexture.miscUI3).graphic.Texture, x2, xL, 0, 0, slotLength, 23 - minimize, slotLength, 23 - minimize, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)

                    DrawText(EnumText.NORMALTEXT1, GetText(11), New Vector2(x2 + 5, xL + 1), dfColor, GameWindow, 0, 0, 13)

                    ' After subtracting 12, row i's text sits at the original top + 32i - 12, so
                    ' row 1 is 20 pixels below the header top. Input_QuestLogMenu uses the same
                    ' offsets.
                    xL = xL - 12 'line bonus for default
                    If Not MinimizeQuestLog Then
                        ' At most six rows are drawn. Entries beyond six stay tracked but are not
                        ' shown.
                        For i = 1 To 6
                            If i > QuestLog.Count Then Continue For
                            'Color Rewards

                            'Set Color
                            bgColor = getColor.Yellow

                            ' Valid entries are PlayerQuest indexes from 1 to 255. Any other entry
                            ' goes to AddQuestToLog, and drawing stops for this frame.
                            If QuestLog(i - 1) > 0 And QuestLog(i - 1) <= 255 Then

                                ' An emptied quest is removed here, and a completed one (Status 2)
                                ' below, in the middle of the loop. The loop then exits so the
                                ' shifted list is not read with old indexes, and the remaining
                                ' rows reappear on the next frame.
                                If PlayerQuest(QuestLog(i - 1)).QuestNum = 0 Then
                                    QuestLog.RemoveAt(i - 1)
                                    Exit For
                                End If

                                With PlayerQuest(QuestLog(i - 1))
                                    textQuest = GetQuestName(.QuestNum)

                                    If .Status = 2 Then
                                        QuestLog.RemoveAt(i - 1)
                                        Exit For
                                    End If

                                    'Calculate Objetive Lines
                                    objCount = .CurrentCount

                                    qObjetive = getQuestObjetive(.QuestNum, .ActualTask, objCount)

                                    ' Green marks a met objective in four cases: stored experience
                                    ' reaches Amount, the player's level reaches Amount, any event
                                    ' point is counted, or a generic count reaches Amount. Order 0
                                    ' stays yellow. A generic task with Amount 0 turns green on
                                    ' its first count, while one with Amount 10 needs a count of
                                    ' 10.
                                    Select Case Quest(.QuestNum).Task(.ActualTask).order
                                        Case EnumObjective.EXP_STORED
                                            If objCount >= Quest(.QuestNum).Task(.ActualTask).Amount Then bgColor = getColor.Green
                                        Case EnumObjective.get_reach_LvL
                                            If Player(MyIndex).GetLevel >= Quest(.QuestNum).Task(.ActualTask).Amount Then bgColor = getColor.Green
                                        Case EnumObjective.Reach_Event_Point 'Got the point in the event.
                                            If objCount > 0 Then bgColor = getColor.Green
                                        Case Else
                                            If Quest(.QuestNum).Task(.ActualTask).order = 0 Then
                                            Else
                                                If Quest(.QuestNum).Task(.ActualTask).Amount > 0 Then
                                                    If objCount >= Quest(.QuestNum).Task(.ActualTask).Amount Then
                                                        bgColor = getColor.Green
                                                    End If
                                                Else
                                                    If objCount > 0 Then
                                                        bgColor = getColor.Green
                                                    End If
                                                End If
                                            End If
                                    End Select

                                    'Quest Background
                                    xN = GetFontWidth(textQuest, 1)
                                    xN2 = GetFontWidth(qObjetive, 1)

                                    ' The row background moves down 31 pixels per row, while the
                                    ' icon and the text move down 32.
                                    RenderTexture(Tex_UI(UITexture.miscUI3).graphic.Texture, x2, xL + 4 + i * 31 _
                                         , 0, 23, slotLength, 31, slotLength, 31, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)

                                    RenderTexture(Tex_UI(UITexture.Icons).graphic.Texture, x2 + 1, xL + 2 + i * 32 _
                                          , 16 * 12, 0, 16, 16, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                                    'Print Name Quest
                                    DrawText(EnumText.NORMALTEXT1, textQuest, New Vector2(x2 + 17, xL + i * 32), dfColor, GameWindow, 0, 0, 13)
                                    'print Quest Objetive
                                    DrawText(EnumText.NORMALTEXT1, qObjetive, New Vector2(x2 + 5, xL + 14 + i * 32), ColorRGBA(bgColor.R, bgColor.G, bgColor.B, 255), GameWindow, 0, 0, 13)

                                    'Draw mark when complete
                                    If chatShowLine = "|" Then minY = xL Else minY = xL + 1

                                    ' The check mark shows only on green rows. Its y moves by one
                                    ' pixel depending on the value of chatShowLine.
                                    If bgColor = getColor.Green Then
                                        RenderTexture(Tex_UI(UITexture.Icons).graphic.Texture, x2 - 30, minY + 1 + i * 31 _
                                              , 0, 0, 32, 32, 16, 16, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                    End If
                                    ' Records the bottom of this row so the fade strip lands under
                                    ' the last row drawn. For example, xL 88 and i 2 give 88 + 62
                                    ' + 4 + 31 = 185.
                                    minY = xL + i * 31 + 4 + 31
                                End With
                            Else
                                AddQuestToLog(i - 1, True)
                                Exit For
                            End If
                        Next
                        'Fade bottom
                        RenderTexture(Tex_UI(UITexture.miscUI3).graphic.Texture, x2, minY _
                             , 0, 182, slotLength, 3, slotLength, 3, ColorRGBA(255, 255, 255, 180), GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If

                End If
                'Background Button Behind of Quest Title
                DrawButtonByWindow(UIEnum.QUESTLOG, 50, 255)

                'Draw Soccer Portal
            End If


            ' Maps 45 to 47 draw a panel below the tracker. Its top is an absolute value, not
            ' taken from the window position.
            Select Case Player(MyIndex).GetMap
                Case 45 To 47

                    ' The top is 168 with no tracked quests, 190 when minimized, and otherwise 195
                    ' plus 31 per tracked quest. For example, three quests give 288, or 155
                    ' without the minimap.
                    If IsNothing(QuestLog) Then HasQuest = False Else HasQuest = IIf(QuestLog.Count > 0, True, False)
                    If Not HasQuest Then
                        xL = 168
                    Else
                        If HasQuest = True Then

                            If MinimizeQuestLog Then
                                xL = 190
                            Else
                                xL = 195 + QuestLog.Count * 31
                            End If
                        End If
                    End If
                    xL -= IIf(CanShowMinimap(), 0, 133)

                    RenderTexture(Tex_UI(UITexture.miscUI4).graphic.Texture, x2, xL _
                          , 0, 0, Tex_UI(UITexture.miscUI4).graphic.Texture.Size.X, Tex_UI(UITexture.miscUI4).graphic.Texture.Size.Y,
                          Tex_UI(UITexture.miscUI4).graphic.Texture.Size.X, Tex_UI(UITexture.miscUI4).graphic.Texture.Size.Y,
                          ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)

                    DrawFonte(GetText(279), dfColor, x2 + 10, xL + 6, 0, GameWindow, False, 2, 0, 0, 1)

                    ' Each map picks a column 159 pixels wide from the miscUI11 strip: map 45 uses
                    ' column 1, map 46 column 0 and map 47 column 2.
                    Select Case Player(MyIndex).GetMap
                        Case 45
                            RenderTexture(Tex_UI(UITexture.miscUI11).graphic.Texture, x2 + 3, xL + 32 _
                             , 159 * 1, 0, 159, 130, 159, 130, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)
                            DrawFonte(GetText(280), dfColor, x2 + 9, xL + 140, 0, GameWindow, False, 2, 0, 0, 1)
                        Case 46
                            RenderTexture(Tex_UI(UITexture.miscUI11).graphic.Texture, x2 + 3, xL + 32 _
                             , 159 * 0, 0, 159, 130, 159, 130, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)
                            DrawFonte(GetText(281), dfColor, x2 + 9, xL + 140, 0, GameWindow, False, 2, 0, 0, 1)
                        Case 47
                            RenderTexture(Tex_UI(UITexture.miscUI11).graphic.Texture, x2 + 3, xL + 32 _
                             , 159 * 2, 0, 159, 130, 159, 130, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)
                            DrawFonte(GetText(282), dfColor, x2 + 9, xL + 140, 0, GameWindow, False, 2, 0, 0, 1)
                    End Select

                ' Maps 38 and 56 always show the event panel. On other maps it appears only when
                ' that map's moral entry has a positive int(1).
                Case 38, 56 'if we go PvP draw the goal Stuff

                    drawEventQuestUI(x2, xL)

                Case Else

                    If Moral(Map.Moral).int(1) > 0 Then
                        drawEventQuestUI(x2, xL)
                    End If

            End Select

        Catch ex As Exception
            'ignore this error
        End Try
        ' Runs after both a normal finish and a swallowed error, so the view switch made at the
        ' start is always undone.
        SetGameView(False, GetScreenView(UIEnum.QUESTLOG))
    End Sub


    ''' <summary>
    ''' Returns True when the tracker used up the click and False otherwise. Only mouse down (Handle
    ''' 1) is handled.
    ''' </summary>
    Public Function Input_QuestLogMenu(myButton As Byte, Handle As Byte) As Boolean
        Dim i As Integer, x2 As Integer, xL As Integer
        Dim x1 As Integer
        Dim iL As Integer, xn1 As Integer, xN2 As Integer, xNext As Integer
        Dim slotQuest As Integer

        Select Case Handle
            Case 1 'mouse down

                If Not IsNothing(QuestLog) Then
                    ' Button 50 is the header that DrawUI_QuestLog draws. A hit on it toggles
                    ' minimized mode; otherwise the rows are tested.
                    Dim mouseDown As Boolean = HandleMouseDownByWindow(UIEnum.QUESTLOG, 50)
                    If Not mouseDown Then
                        If Not MinimizeQuestLog Then
                            x2 = GetUIPos(UIEnum.QUESTLOG, False).x
                            ' Unlike drawing, hit-testing stays in screen pixels. Every offset is
                            ' multiplied by ScreenZoom, including the 133-pixel minimap shift.
                            xL = GetUIPos(UIEnum.QUESTLOG, False).y - (IIf(CanShowMinimap(), 0, 133) * ScreenZoom)

                            'Check what Quest we choice
                            For i = 1 To 6
                                x1 = x2
                                iL = xL
                                'Calculate Objetive Lines
                                If i <= QuestLog.Count Then
                                    With PlayerQuest(QuestLog(i - 1))
                                        xn1 = GetFontWidth(Quest(.QuestNum).Name, 1)
                                        xN2 = GetFontWidth(getQuestObjetive(.QuestNum, .ActualTask, .CurrentCount), 1)

                                        ' Row i's top is xL + (32i - 12), scaled, which matches
                                        ' the text rows as drawn. For example, zoom 1 and i 2 give
                                        ' xL + 52.
                                        iL += i * (32 * ScreenZoom) - (12 * ScreenZoom)
                                        ' The quest name area starts 17 units right of the left
                                        ' edge and covers 165 by 28 units, scaled.
                                        x1 += 17 * ScreenZoom

                                        'First Coordinate - Info Quest
                                        If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x1, iL), New Vector2(165 * ScreenZoom, 28 * ScreenZoom), False) Then
                                            If Not GUIWindow(UIEnum.QUESTBOOK).Visible Then
                                                GUIAction(UIEnum.QUESTBOOK, False, False)
                                            End If
                                            If Player(MyIndex).AmountOfQuests > 0 Then
                                                ' The quest book lists only active quests (Status
                                                ' 1). The selected index is therefore this quest's
                                                ' position among them, counted from 1, not its
                                                ' PlayerQuest index.
                                                For j As Integer = 1 To Player(MyIndex).AmountOfQuests
                                                    If PlayerQuest(j).Status = 1 Then
                                                        slotQuest = slotQuest + 1
                                                        If PlayerQuest(j).QuestNum = .QuestNum Then
                                                            QuestTabSelected = 1
                                                            QuestSelectedIndex = slotQuest
                                                            Return True
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            ' The click counts as used even when the quest is not
                                            ' among the active ones.
                                            Return True
                                        Else

                                            ' The 16 by 16 icon at the row's left edge, on the
                                            ' same row top, removes the quest from tracking.
                                            xNext = xL + (i * (32 * ScreenZoom) - (12 * ScreenZoom))
                                            x1 = x2 + 1 * ScreenZoom

                                            'Second Coordinate - To Delete Quest
                                            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x1, xNext), New Vector2(16 * ScreenZoom, 16 * ScreenZoom), False) Then
                                                If QuestLog.Count - 1 < 0 Then
                                                    Return True
                                                Else
                                                    ' Type 1 quests cannot be removed from tracking
                                                    ' below level 10. Message 297 is shown and the click
                                                    ' counts as used.
                                                    If Player(MyIndex).GetLevel < 10 And Quest(PlayerQuest(QuestLog(i - 1)).QuestNum).Type = 1 Then 'Player level < 10
                                                        CheckLogMsg(GetText(297), getColor.Red)
                                                        Return True
                                                    End If
                                                    QuestLog.RemoveAt(i - 1)
                                                    ' The saved list is rebuilt from scratch with seven
                                                    ' slots, 0 to 6, filled from index 1. Index 0 stays
                                                    ' unused and entries past 6 are dropped.
                                                    OptionsQuestLog.Player(playerQuestLogTemp).QuestList = Nothing
                                                    ReDim OptionsQuestLog.Player(playerQuestLogTemp).QuestList(6)
                                                    For j As Integer = 1 To QuestLog.Count
                                                        If j <= UBound(OptionsQuestLog.Player(playerQuestLogTemp).QuestList) Then
                                                            OptionsQuestLog.Player(playerQuestLogTemp).QuestList(j) = QuestLog(j - 1)
                                                        End If
                                                    Next j
                                                    ' Writes the rebuilt list through
                                                    ' saveOptionsQuestLog so the change is kept.
                                                    saveOptionsQuestLog(False)
                                                End If
                                                Return True
                                            End If
                                        End If
                                    End With
                                End If
                            Next
                        End If
                    ElseIf mouseDown = True Then
                        'Click to Minimize
                        MinimizeQuestLog = Not MinimizeQuestLog
                        Return True
                    End If

                End If

        End Select

        ' Reached when the click hit no tracker area, when QuestLog is Nothing, or when the handle
        ' is not 1.
        Return False
    End Function

End Module
