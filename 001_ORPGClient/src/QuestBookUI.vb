''' <summary>
''' Shows the quest book's three tabs as scrollable lists of 16 visible rows and handles clicks,
''' double clicks, window buttons and the wheel. UpdateList rebuilds the in-progress and completed
''' slot lists from PlayerQuest. MouseInput refreshes those lists before hit-testing rows, using
''' Scroll to map rows to entries, and MouseWheel keeps Scroll within the current tab's length. The
''' selection lives in the shared QuestSelectedIndex and the open tab in QuestTabSelected.
''' </summary>
Public Class QuestBookUI

    Enum QuestTab
        available
        inprogress
        completed
    End Enum

    Public Scroll As Short
    Public Signal As Boolean
    Public Hover As Boolean
    ''' <summary>
    ''' Lists of PlayerQuest slot numbers filled from index 1; index 0 is a placeholder, so UBound
    ''' equals the entry count.
    ''' </summary>
    Private InProgress() As UInt16 = New UInt16(0) {}
    Private IsCompleted() As UInt16 = New UInt16(0) {}

    Public Sub UpdateList()
        ' The available tab reads AvailableQuests directly and needs no rebuild.
        If QuestTabSelected = QuestTab.available Then
            Exit Sub
        End If

        ' With no quests the lists are not reset and keep their earlier contents.
        If Player(MyIndex).AmountOfQuests > 0 Then
            InProgress = New UInt16(0) {}
            IsCompleted = New UInt16(0) {}
            For SlotNum = 1 To Player(MyIndex).AmountOfQuests
                With PlayerQuest(SlotNum)
                    ' Slots 1 to 3 with statuses 1, 2, 1 give InProgress = {0, 1, 3} and
                    ' IsCompleted = {0, 2}; other statuses are left out.
                    If .status = 1 Then
                        ReDim Preserve InProgress(UBound(InProgress) + 1)
                        InProgress(UBound(InProgress)) = SlotNum
                    ElseIf .status = 2 Then
                        ReDim Preserve IsCompleted(UBound(IsCompleted) + 1)
                        IsCompleted(UBound(IsCompleted)) = SlotNum
                    End If
                End With
            Next
        End If
    End Sub

    Public Sub MouseInput(ByVal msButton As Byte, ByVal msAction As Byte, Optional ByVal msWheelDown As Boolean = False)

        Try

            Select Case msAction
                ' Mouse down and double click share one path and are told apart only after a row
                ' is hit.
                Case InputTypes.MouseDown, InputTypes.DoubleClick
                    If HandleMouseDownByWindow(UIEnum.QUESTBOOK, 50) Then Exit Sub

                    Select Case msButton
                        Case MOUSE.Left
                            Dim X, Y, CW As Integer
                            ' Rebuilding on every click keeps row indices in step with the current
                            ' quest states.
                            UpdateList()
                            For i = 1 To 255
                                ' Only rows Scroll+1 to Scroll+16 are visible and tested.
                                If i > Scroll And i < (Scroll + 17) Then

                                    X = CInt(GetUIPos(UIEnum.QuestBook).x + (21 * ScreenZoom))
                                    ' Rows start 47 pixels down and sit 18 apart, so with Scroll
                                    ' 2, row 3 is at 47 + 18 = 65 before zoom.
                                    Y = CInt(GetUIPos(UIEnum.QuestBook).y + (47 * ScreenZoom) + ((i - Scroll) * (18 * ScreenZoom)))

                                    Select Case QuestTabSelected
                                        Case QuestTab.available
                                            If i > UBound(AvailableQuests) Then Exit For
                                            CW = GetFontWidth(GetQuestName(AvailableQuests(i)))
                                        Case QuestTab.inprogress
                                            If i > UBound(InProgress) Then Exit For
                                            CW = GetFontWidth(GetQuestName(PlayerQuest(InProgress(i)).questnum))
                                        Case QuestTab.completed
                                            If i > UBound(IsCompleted) Then Exit For
                                            CW = GetFontWidth(Quest(PlayerQuest(IsCompleted(i)).questnum).Name)
                                    End Select

                                    ' The hit box spans the quest name's text width and 10 pixels
                                    ' in height, both scaled by ScreenZoom.
                                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2((CW * ScreenZoom), 10 * ScreenZoom)) Then
                                        Select Case msAction
                                            Case InputTypes.MouseDown
                                                ' Selecting a row clears AnimatedText(1), hides the
                                                ' quest dialog and calls ClearTutorial when
                                                ' tutorialIndex is 4.
                                                QuestSelectedIndex = i
                                                AnimatedText(1) = Nothing
                                                ShowQuestDialog = False
                                                If tutorialIndex = 4 Then ClearTutorial()
                                                Exit For
                                            Case InputTypes.DoubleClick
                                                ' A double click acts only on the in-progress tab,
                                                ' adding the slot to the log when QuestInProgress
                                                ' confirms it.
                                                If QuestTabSelected = QuestTab.inprogress Then
                                                    If QuestInProgress(InProgress(i)) Then
                                                        AddQuestToLog(InProgress(i))
                                                        Exit For
                                                    End If
                                                End If
                                        End Select
                                    End If
                                End If
                            Next
                    End Select

                Case InputTypes.MouseUp
                    If Input_CloseButton(UIEnum.QuestBook) Then Exit Sub
                    Dim B As Boolean


                    For i = 1 To 50
                        Select Case HandleMouseUpByWindow(UIEnum.QUESTBOOK, i, B)
                            ' Each case compares the value returned for the released button; 78
                            ' and 79 scroll by one row.
                            Case 78
                                MouseWheel(False)
                            Case 79
                                MouseWheel(True)
                            Case 82 ' show dialog
                                If GUIWindow(UIEnum.QUESTBOOK).Visible Then
                                    CheckQuestDialog()
                                End If
                            Case 95
                                ' Switching tab clears the selection and returns to the top of the
                                ' list.
                                QuestTabSelected = QuestTab.available
                                QuestSelectedIndex = Nothing
                                Scroll = 0
                            Case 96
                                QuestTabSelected = QuestTab.inprogress
                                QuestSelectedIndex = Nothing
                                Scroll = 0
                            Case GUIWindow(UIEnum.QUESTBOOK).button(5)
                                ' Opening the world map needs a valid selection, inString()
                                ' returning False, either the map already visible or a current map
                                ' with a World value, and CanQuestWorldMap.
                                If NotValid(QuestSelectedIndex, 255) Then Exit Sub
                                If Not inString() Then
                                    If GUIWindow(UIEnum.WORLDMAP).Visible Or MapAnimation(Player(MyIndex).GetMap).World > 0 Then
                                        If CanQuestWorldMap Then
                                            OpenWorldmap(MapAnimation(Player(MyIndex).GetMap).World)
                                        End If
                                    End If
                                End If
                            Case GUIWindow(UIEnum.QUESTBOOK).button(6)
                                QuestTabSelected = QuestTab.completed
                                QuestSelectedIndex = Nothing
                                Scroll = 0
                        End Select
                        If B Then Exit For
                    Next
                Case InputTypes.MouseWheel
                    If msButton <> MOUSE.Middle Then Exit Sub
                    MouseWheel(msWheelDown)
            End Select

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

    Private Sub MouseWheel(ByVal dirDown As Boolean)
        If dirDown Then
            ' Scroll advances only while below 251 and while a further row exists. With 20
            ' in-progress entries (UBound 20), it stops at 4, showing rows 5 to 20.
            If Scroll < 251 Then
                Select Case QuestTabSelected
                    Case QuestTab.available
                        If Scroll + 16 <= UBound(AvailableQuests) - 1 Then
                            Scroll += 1S
                        End If
                    Case QuestTab.inprogress
                        If Scroll + 16 <= UBound(InProgress) - 1 Then
                            Scroll += 1S
                        End If
                    Case QuestTab.completed
                        If Scroll + 16 <= UBound(IsCompleted) - 1 Then
                            Scroll += 1S
                        End If
                End Select
            End If
        Else
            If Scroll > 0 Then Scroll -= 1S
        End If
    End Sub

End Class
