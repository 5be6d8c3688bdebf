' Applies pending UI work on the calling thread each time UpdateUI runs, by polling module-level
' request flags that other code sets and clearing each one once its work is done. On every call it
' refreshes the map, admin and moderation panels if their flags are up. It resizes the game window
' and rebuilds the chat after a resolution or screen-mode change. It also recolours
' condition-editor lines and opens whichever editor forms have been requested. Most editor
' openings follow one order: fill the index list and lookup combos from the client's data arrays,
' Show the form, select the first entry, then call that editor's init routine. The whole body
' shares one Try, so an exception stops the rest of that call and is passed to GetExceptionInfo. A
' flag whose section threw before it was cleared stays set, so that work is tried again on the
' next call.
Partial Module modGameEditors

    Public Sub UpdateUI(ByVal Tick As Long)
        Try
            ' The reload request is only acknowledged here by clearing it; nothing else in this
            ' method depends on it.
            If ReloadFrmMain Then ReloadFrmMain = False

            ' This flag is not cleared in this method, so LoadGame runs on every call until some
            ' other code resets loadMainGame.
            If loadMainGame Then LoadGame()

            ' Runs unconditionally on every call, before any of the flag-driven sections.
            showEditorPic()

            ' colour is only used by the condition-line highlighting further down. i is one shared
            ' counter that every loop in the method reuses.
            Dim colour As Color
            Dim i As Integer

            'Map Editor
            If frmMap.Visible Then
                ' This is a one-shot request. The scrollbar limit changes only when the warp
                ' option is checked, yet the flag is cleared in every case, so other options keep
                ' their previous maximum.
                If updateMapAttributes Then
                    With frmMap
                        If .optWarp.Checked Then .scrlAttributes.Maximum = 255
                    End With
                    updateMapAttributes = False
                End If
            End If

            If frmEditor_Admin.Visible Then
                ' The map list is rebuilt in full for ids 1 to MAX_MAPS, each shown as "#" plus
                ' the id plus the map name. The flag is cleared only after the rebuild, so a throw
                ' partway through repeats the whole rebuild on the next call.
                If AdminInfo.Update Then
                    With frmEditor_Admin.lstIndex
                        .Items.Clear()
                        For i = 1 To MAX_MAPS
                            .Items.Add("#" & i & " " & AdminInfo.Map(i))
                        Next
                        AdminInfo.Update = False
                    End With
                End If
            End If

            If frmEditor_Moderation.Visible Then
                ' The report list is rebuilt only when ReportCount is above zero, so with no
                ' reports the previous items stay on screen. Reports are stored from index 0 but
                ' shown from #1, so ReportedList(0) appears as "#1 ...", and the loop stops at the
                ' first empty entry.
                If ModerationPanel Then
                    With frmEditor_Moderation
                        If ReportCount > 0 Then
                            .lstReportList.Items.Clear()
                            For i = 0 To ReportCount
                                If String.IsNullOrEmpty(ReportedList(i)) Then Exit For
                                .lstReportList.Items.Add(String.Format("#{0} {1}", i + 1, ReportedList(i)))
                            Next i
                        End If

                        ' The OX list is always rebuilt. It stops at the first empty question, so
                        ' a question placed after a gap in OXQuestion is not listed.
                        .lstOXList.Items.Clear()
                        For i = 1 To 255
                            If String.IsNullOrEmpty(OXQuestion(i)) Then Exit For
                            .lstOXList.Items.Add(String.Format("#{0} {1}", i, OXQuestion(i)))
                        Next i

                    End With
                    ModerationPanel = False
                End If
            End If

            ' Sized and filled only inside the resolution branch, where it holds a snapshot of the
            ' chat while Chat is cleared.
            Dim tmpChatRec() As ChatRec


            With frmMainGame
                ' Options UI
                If DoTheResChange Or UpdateScreen Then
                    ' Both dimensions come from the same resolution index in Options.
                    ' SetScreenResolution is called once for each axis.
                    ScreenWidth = SetScreenResolution(Options.Resolution).x
                    ScreenHeight = SetScreenResolution(Options.Resolution).y
                    ' The chat line height is measured from the glyph "W" at the current chat font
                    ' size, so a font size change takes effect through this same branch.
                    ChatTextHeight = GetTextHeight("W", CByte(GetChatFontSize()), 1)
                    .picscreen.Width = ScreenWidth
                    .picscreen.Height = ScreenHeight
                    If FullScreen = False Then
                        ' In windowed mode the form is made larger than the picture by fixed
                        ' margins of 16 and 39 pixels. AutoSize is switched back on only when the
                        ' desktop zoom size differs from the screen resolution in both width and
                        ' height.
                        .Width = ScreenWidth + 16
                        .Height = ScreenHeight + 39
                        .AutoSize = False
                        If myDesktopZoomSize.Width <> GetScreenResolution().x Then
                            If myDesktopZoomSize.Height <> GetScreenResolution().y Then
                                .AutoSize = True
                            End If
                        End If
                    End If
                    ' The view is reset to span exactly 0..ScreenWidth by 0..ScreenHeight before
                    ' SetCamera and InitialiseGUI run, so both work against the new size rather
                    ' than the old one.
                    GameWindow.SetView(New SFML.Graphics.View(New SFML.Graphics.FloatRect(0, 0, ScreenWidth, ScreenHeight)))
                    SetCamera()
                    InitialiseGUI(True)

                    If frmMap_Settings.Visible Then
                        With frmMap_Settings
                            ' The title is refreshed because the player's map and the map limits
                            ' appear in it, e.g. "#12 Forest - MaxX: .. MaxY: ..".
                            .Text = String.Format("#{0} {1} - MaxX: {2} MaxY: {3}", Player(MyIndex).GetMap(), .txtName.Text, MAX_MAPX, MAX_MAPY)
                        End With
                    End If

                    '////////////////////////////
                    '/// Event Chat
                    ReDim tmpChatRec(MaxChat)
                    ' The chat is copied field by field into tmpChatRec before ClearChat wipes
                    ' Chat, because the merge and refill below read only from this copy.
                    If InGame Then
                        For i = 0 To MaxChat
                            tmpChatRec(i).Text = Chat(i).Text
                            tmpChatRec(i).Type = Chat(i).Type
                            tmpChatRec(i).Space = Chat(i).Space
                            tmpChatRec(i).OffTmr = Chat(i).OffTmr
                            tmpChatRec(i).Color = Chat(i).Color
                            tmpChatRec(i).MultiLine = Chat(i).MultiLine
                            tmpChatRec(i).Tsp = Chat(i).Tsp
                            tmpChatRec(i).Megaphone = Chat(i).Megaphone
                        Next

                        ' Clear out the chat before we start filling it.
                        ClearChat()

                        ' Walking from high to low index, a non-empty entry absorbs the text of
                        ' the entry just below it when that one is flagged MultiLine, and that
                        ' lower entry is then emptied. Example: 5 = "Hello " and 4 = "world" with
                        ' MultiLine gives 5 = "Hello world" and 4 = "". Each entry absorbs at most
                        ' its immediate neighbour, and index 0 is never absorbed because of the i
                        ' - 1 > 0 test.
                        For i = 400 To 0 Step -1
                            If Not String.IsNullOrEmpty(tmpChatRec(i).Text) Then
                                If i - 1 > 0 Then
                                    If tmpChatRec(i - 1).MultiLine Then
                                        tmpChatRec(i).Text &= tmpChatRec(i - 1).Text
                                        tmpChatRec(i - 1).Text = ""
                                        tmpChatRec(i - 1).MultiLine = False
                                    End If
                                End If
                            End If
                        Next

                        ' Start filling the chat with the stuff we saved.
                        For i = 400 To 0 Step -1
                            ' Surviving entries are re-added from high to low index. Each keeps
                            ' its colour, type and a copy of its megaphone data, with an empty
                            ' first argument and 0 in the fourth.
                            If Not String.IsNullOrEmpty(tmpChatRec(i).Text) Then
                                AddToChat("", tmpChatRec(i).Text, tmpChatRec(i).Color, 0, tmpChatRec(i).Megaphone.Copy, tmpChatRec(i).Type)
                            End If
                        Next
                    End If
                    '/// Event Chat
                    '////////////////////////////

                    DoTheResChange = False
                End If

                ' A full-screen request is dropped, in both Options and the runtime flag, when the
                ' chosen resolution does not equal the desktop size. Such a case then falls into
                ' the windowed branch below.
                If UpdateScreen Then
                    If FullScreen Then
                        If ScreenWidth <> myDesktopSize.Width Or
                            ScreenHeight <> myDesktopSize.Height Then
                            Options.FullScreen = False
                            FullScreen = False
                        End If
                    End If
                    Select Case FullScreen
                        Case False

                            .FormBorderStyle = FormBorderStyle.FixedSingle
                            .WindowState = FormWindowState.Normal
                            .Width = ScreenWidth + 16
                            .Height = ScreenHeight + 39
                            ' Centres the window on the desktop. Example: a 1920x1080 desktop with
                            ' an 800x600 picture gives an 816x639 form. X = 960 - 408 = 552, and Y
                            ' = 540 - 319.5 = 220.5, which Integer conversion rounds to the even
                            ' value 220.
                            Dim X As Integer = (myDesktopSize.Width / 2) - (.Width / 2)
                            Dim Y As Integer = (myDesktopSize.Height / 2) - (.Height / 2)
                            ' The working area excludes the taskbar, so a non-zero edge shows
                            ' where the taskbar sits. The window is shifted by half its size, and
                            ' only the first edge that matches is applied. Example: a 40-pixel
                            ' bottom taskbar gives Bottom = 1040, so Y -= 20.
                            Dim dRect As Rectangle = My.Computer.Screen.WorkingArea
                            ' Are we using the taskbar?
                            If dRect.Top > 0 Then ' Top
                                Y += dRect.Top / 2
                            ElseIf dRect.Bottom > 0 AndAlso dRect.Bottom <> myDesktopSize.Height Then ' Bottom
                                Y -= (myDesktopSize.Height - dRect.Bottom) / 2
                            ElseIf dRect.Left > 0 Then ' Left
                                X += dRect.Left / 2
                            ElseIf dRect.Right > 0 Then ' Right
                                X -= (myDesktopSize.Width - dRect.Right) / 2
                            End If

                            .Location = New System.Drawing.Point(X, Y)

                        Case True
                            ' Full screen is borderless, placed at the primary screen's X and top
                            ' 0, and sized exactly to the picture.
                            .Location = New Point(Screen.PrimaryScreen.Bounds.X, 0)
                            .FormBorderStyle = FormBorderStyle.None
                            .Width = ScreenWidth
                            .Height = ScreenHeight
                    End Select

                    ' Cleared only after the window has been placed. DoTheResChange was already
                    ' cleared in the branch above, so both requests are done once per change.
                    UpdateScreen = False

                End If

                ' focus
                focusGame = (GetActiveWindow() = .Handle)


            End With

            ' These editor previews are drawn only while their own form is the foreground window,
            ' compared by handle.
            Dim nActiveWindow As System.IntPtr = GetActiveWindow()
            Select Case nActiveWindow

                Case frmSpell.Handle
                    EditorSpell_BltIcon()

                Case frmEditor_Condition.Handle
                    draw_EditorConditions()

            End Select

            ' AutoReLocated
            If frmEditor_Admin.Visible Then
                ' Repositioned on every call, so the admin panel stays docked to the left edge of
                ' the main window when that window moves.
                frmEditor_Admin.Left = frmMainGame.Left - frmEditor_Admin.Width
                frmEditor_Admin.Top = frmMainGame.Top

            End If

            'Interruptor Box
            If frmEditor_Condition.Visible And EditorIndex > 0 Then
                ' Each of the 150 lines of the edited condition is checked, and lines whose Void
                ' is None are skipped. Line i sits at list row i - 1, because condition lines
                ' count from 1 and list rows from 0.
                For i = 1 To 150
                    If Not Condition(EditorIndex).Line(i).Void = ActionType.None Then
                        With frmEditor_Condition.lsvLines
                            If i - 1 <= .Items.Count Then
                                Try
                                    If Not IsNothing(.Items.Item(i - 1).SubItems.Item(1).Text) Then
                                        Dim Status As String = .Items.Item(i - 1).SubItems.Item(1).Text
                                        ' The status test ignores case. A syntax error wins over
                                        ' every other colour, including the selected line.
                                        If LCase(Status).Contains("syntaxis error") Then
                                            colour = Color.Red
                                        Else
                                            ' Below an error, the priority is: selected line in
                                            ' cadet blue, then breakpoint in yellow, then tag
                                            ' lines in peru, then white. Only the first cell's
                                            ' background is changed.
                                            Select Case i
                                                Case ConditionSelectedLine
                                                    colour = Color.CadetBlue
                                                Case Else

                                                    If Condition(EditorIndex).Line(i).BreakPoint Then
                                                        colour = Color.Yellow
                                                    Else
                                                        If Condition(EditorIndex).Line(i).Void = ActionType.Tag Then
                                                            colour = Color.Peru
                                                        Else
                                                            colour = Color.White
                                                        End If
                                                    End If

                                            End Select
                                        End If
                                        .Items.Item(i - 1).SubItems.Item(0).BackColor = colour
                                    End If

                                Catch ex As ArgumentOutOfRangeException
                                    'Leave this exception as is. Somehow LSV return invalid line
                                End Try
                            End If
                        End With

                    End If
                Next
            End If

            ' frmmaingamevisible holds the wanted visibility of the main window. It is applied
            ' only when it differs from the actual state, and TopMost is forced off either way.
            If frmmaingamevisible <> frmMainGame.Visible Then
                frmMainGame.Visible = frmmaingamevisible
                frmMainGame.TopMost = False 'Temporary
            Else
                If FullScreen Then frmMainGame.TopMost = False 'Temporary
            End If

            ' Map Editor
            If InitMapEditor Then
                ' Editor is set before MapEditorInit runs, so the init sees the map editor as the
                ' active one.
                Editor = EDITOR_MAP
                MapEditorInit()
                InitMapEditor = False
            End If

            ' Items Editor
            If InitItemEditor Then
                ' The item editor's filling is done in ItemEditorPreInit rather than inline here.
                ItemEditorPreInit()
                InitItemEditor = False
            End If

            '  puzzle
            If InitPuzzleEditor Then
                With frmEditor_Puzzles
                    ' Like most editors below, the form is filled only when it is not already
                    ' open. A request while it is visible just clears the flag and keeps the
                    ' user's current state.
                    If Not .Visible Then
                        Editor = EDITOR_PUZZLE
                        .lstIndex.Items.Clear()
                        For i = 1 To MaxPuzzles
                            .lstIndex.Items.Add(i & ": " & Puzzle(i).Name)
                        Next
                        .cmbMap.Items.Clear()
                        For i = 1 To MAX_MAPS
                            .cmbMap.Items.Add(i & ": " & AdminInfo.Map(i))
                        Next
                        .Show()
                        ' The first entry is selected after Show and before PuzzleEditorInit,
                        ' which is the order most editors below keep.
                        .lstIndex.SelectedIndex = 0
                        PuzzleEditorInit()
                    End If
                End With
                InitPuzzleEditor = False
            End If

            ' resource
            If InitResourceEditor Then
                With frmResource
                    If Not .Visible Then
                        Editor = EDITOR_RESOURCE
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_RESOURCE
                            ' Any Nothing field becomes an empty string before the Trim$ label and
                            ' the editor read it; fields that are already strings are left as they
                            ' are.
                            If String.IsNullOrEmpty(Resource(i).Name) Then Resource(i).Name = ""
                            If Resource(i).SuccessMessage Is Nothing Then Resource(i).SuccessMessage = ""
                            If Resource(i).ESName Is Nothing Then Resource(i).ESName = ""

                            .lstIndex.Items.Add(i & ": " & Trim$(Resource(i).Name))
                        Next

                        FillComboBox(.cmbLighting, Light)
                        FillComboBox(.cmbAchievements, Awards)
                        FillComboBox(.cmbToolRequired, Item)

                        .Show()
                        .lstIndex.SelectedIndex = 0

                        ResourceEditorInit()
                    End If
                End With
                InitResourceEditor = False
            End If

            '_____________________________________________________________________________ qu3st3d Addon
            If InitQUESTEditor Then
                With frmQuest
                    If Not .Visible Then
                        Editor = EDITOR_QUEST
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_QUESTS
                            ' Each quest is labelled with its id, the name from GetQuestEditorName
                            ' and its own name.
                            .lstIndex.Items.Add(String.Format("{0}: {1} {2}", i, GetQuestEditorName(i), Quest(i).Name))
                        Next

                        .cmbRecipe.Items.Clear()
                        .cmbRecipe.Items.Add("None")
                        For i = 1 To MAX_CRAFTING
                            .cmbRecipe.Items.Add("#" & i & " " & Crafting(i).Name)
                        Next

                        FillComboBox(.cmbCondition, Condition)

                        .cmbSpellUse.Items.Clear()
                        .cmbSpellUse.Items.Add("None")
                        For i = 1 To MAX_SPELL
                            .cmbSpellUse.Items.Add("#" & i & " " & Spell(i).Name)
                        Next
                        .cmbTutorial.Items.Clear()
                        ' Index 0 is "None", and combo index i shows help entry i - 1, which
                        ' stores names from index 0.
                        For i = 0 To MaxHelpItems
                            If i = 0 Then
                                .cmbTutorial.Items.Add("None")
                            Else
                                .cmbTutorial.Items.Add(String.Format("{0} {1}", i, Help(i - 1).Name(1)))
                            End If
                        Next i

                        .cmbOwner.Items.Clear()
                        .cmbOwner.Items.Add("None")
                        For i = 1 To MAX_NPC
                            .cmbOwner.Items.Add(i & ": " & Trim$(Npc(i).Name))
                        Next

                        ' reward craft
                        FillComboBox(.cmbRecipeReward, Crafting)
                        .cmbVariable.Items.Clear()
                        .cmbVariable.Items.Add("None")
                        ' Variables are listed from 1 to one below the array's upper bound, after
                        ' a "None" at index 0.
                        For i = 1 To UBound(ConditionVars) - 1
                            .cmbVariable.Items.Add(String.Format("{0}: {1}", i, ConditionVars(i)))
                        Next
                        ' reward awards
                        FillComboBox(.cmbAwardReward, Awards)
                        .cmbPartyQuest.Items.Clear()
                        .cmbPartyQuest.Items.Add("None")
                        For i = 1 To MAX_PARTYQUEST
                            ' Listing stops at the first unnamed party quest. As long as no gap
                            ' comes first, the combo index equals the party quest id.
                            If AdminInfo.PartyQuest(i) = "" Then Exit For
                            .cmbPartyQuest.Items.Add(i & ": " & AdminInfo.PartyQuest(i))
                        Next

                        .cmbElementReward.Items.Clear()
                        .cmbElementReward.Items.Add("None")

                        ' Elements are listed up to the first empty name, with "None" at index 0,
                        ' so the combo index matches the element id.
                        For i = 1 To UBound(AdminInfo.Elements)
                            If AdminInfo.Elements(i) = "" Then Exit For
                            .cmbElementReward.Items.Add(i & ": " & AdminInfo.Elements(i))
                        Next

                        .cmbItemRew.Items.Clear()
                        .cmbItem.Items.Clear()
                        .cmbItem.Items.Add("None")
                        .cmbItemRew.Items.Add("None")

                        For i = 1 To MAX_ITEMS
                            ' Both item combos list every slot, so the combo index always equals
                            ' the item id. Empty names show as "Vacio" in one combo and "Ninguno"
                            ' in the other.
                            .cmbItem.Items.Add(String.Format("{0}: {1}", i, IIf(String.IsNullOrEmpty(Item(i).Name), "Vacio", Item(i).Name)))
                            .cmbItemRew.Items.Add(i & ":  " & IIf(Item(i).Name <> "", Item(i).Name, "Ninguno"))
                        Next

                        FillComboBox(.cmbQuestAtEnd, Quest)

                        .Show()


                        ' These defaults are set after Show, then the first quest is selected and
                        ' QuestEditorInit runs last.
                        .cmbLanguage.SelectedIndex = 0
                        .scrlMap.Maximum = MAX_MAPS
                        .scrlReqQuest.Maximum = MAX_QUESTS
                        .cmbQuestList.SelectedIndex = 0
                        .rdbLevel.Checked = True
                        .lstIndex.SelectedIndex = 0
                        QuestEditorInit()
                    End If
                End With
                InitQUESTEditor = False
            End If

            '_________________________________________________________________________ qu3st3d talk Addon
            If initQuestTalkEditor Then
                ' This editor is shown first and filled afterwards, with no visibility check, so
                ' each request refills its dialogue combo.
                Editor = EDITOR_QUESTTALK
                With frmEditor_QuestTalk
                    .Show()
                    .cmbDialogue.Items.Clear()
                    .cmbDialogue.Items.Add("Ninguno")
                    ' Dialogues go up to one below MAX_QUESTS_TALK. Index 1 is selected, the first
                    ' real dialogue rather than "Ninguno".
                    For i = 1 To MAX_QUESTS_TALK - 1
                        .cmbDialogue.Items.Add(String.Format("#{0} {1}", i, QuestTalk(i).Name))
                    Next
                    .cmbDialogue.SelectedIndex = 1
                End With
                initQuestTalkEditor = False
            End If

            ' Map Animation
            If initMapAnimationEditor Then
                With frmEditor_MapAnimation
                    If Not .Visible Then
                        Editor = EDITOR_MAPANIMATION
                        ' Shown after its combo is filled, because loading the form fills the
                        ' controls from the first slot, the world combo included.
                        .cmbWorld.Items.Clear()
                        .cmbWorld.Items.Add("None")
                        For i = 1 To MaxWorld
                            .cmbWorld.Items.Add(String.Format("{0}: {1}", i, World(i).Name))
                        Next

                        ' The map scrollbar is bounded by the map count before the form is shown.
                        .scrlMapNum.Maximum = MAX_MAPS
                        .Show()
                    End If
                End With
                initMapAnimationEditor = False
            End If

            ' Language Editor
            If initLanguageEditor Then
                ' No list is filled here; the language editor is only marked active and shown.
                Editor = EDITOR_LANGUAGE
                frmEditor_Language.Show()
                initLanguageEditor = False
            End If
            '_____________________________________________________________________________

            ' Condition Editor
            If InitConditionEditor Then
                With frmEditor_Condition
                    If Not .Visible Then
                        Editor = EDITOR_CONDITION
                        .lstIndex.Items.Clear()
                        .cmbSwitch.Items.Clear()
                        .cmbSwitch.Items.Add("ninguna")
                        ' Combo index i equals variable id i for the first 100 variables, with
                        ' "ninguna" at 0.
                        For i = 1 To 100
                            .cmbSwitch.Items.Add(String.Format("{0}: {1}", i, ConditionVars(i)))
                        Next
                        .cmbNpc.Items.Clear()
                        .cmbNpc.Items.Add("ninguna")
                        For i = 1 To 500
                            .cmbNpc.Items.Add(String.Format("{0}: {1}", i, Npc(i).Name))
                        Next

                        ' Each of the 500 conditions gets a label of its id and name. Its lines
                        ' are then scanned up to the first empty one, and every PVP check whose
                        ' third value is above zero appends its first value in brackets. Example:
                        ' "12: Arena (3) ".
                        For i = 1 To 500
                            Dim sTemp As New Text.StringBuilder
                            sTemp.Append(String.Format("{0}: {1}", i, Trim(Condition(i).Name)))
                            Dim XXX As Integer
                            For XXX = 1 To 150
                                With Condition(i).Line(XXX)
                                    Select Case .Void
                                        Case ActionType.Condition
                                            If .ActionType = Condition_Action.GetPlayerPVP Then
                                                If .Var(3) > 0 Then
                                                    sTemp.Append(String.Format(" ({0}) ", .Var(1)))
                                                End If
                                            End If
                                        Case ActionType.None
                                            Exit For
                                    End Select
                                End With
                            Next

                            .lstIndex.Items.Add(sTemp.ToString)

                        Next
                        ' The line grid is reset, the form shown and the first condition selected
                        ' before ConditionEditorInit and UpdateSelectLine run.
                        ClearLines(1)
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        ConditionEditorInit()
                        UpdateSelectLine()
                    End If
                End With
                InitConditionEditor = False
            End If

            ' Projectil
            If InitProjectilEditor Then
                With frmProjectile
                    If Not .Visible Then
                        Editor = EDITOR_PROJECTIL
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_PROJECTILES
                            .lstIndex.Items.Add(String.Format("{0}: {1}", i, Projectil(i).Name))
                        Next
                        FillComboBox(.cmbAnimation, Animation)
                        .cmbBuff.Items.Clear()
                        .cmbBuff.Items.Add("Ninguno")
                        ' Buff types 1 to 36 follow "Ninguno", so combo index equals the buff type
                        ' value.
                        For i = 1 To 36
                            .cmbBuff.Items.Add(String.Format("#{0} {1}", i, GetEnumName(i, GetType(BuffType))))
                        Next
                        ' The lookup combos for animations, items and spells are filled through
                        ' the shared FillComboBox helper.
                        FillComboBox(.cmbItem, Item)
                        FillComboBox(.cmbSkill, Spell)
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        ProjectilEditorInit()
                    End If
                End With
                InitProjectilEditor = False
            End If

            ' card
            If InitCardEditor Then
                With frmEditor_Card
                    If Not .Visible Then
                        ' Cards follow the usual order: fill the list, show, select the first
                        ' card, then run CardEditorInit.
                        Editor = EDITOR_CARD
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_CARDS
                            .lstIndex.Items.Add(i & ": " & Trim$(Card(i).Name))
                        Next
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        CardEditorInit()
                    End If
                End With
                InitCardEditor = False
            End If

            ' crafting
            If InitCraftingEditor Then
                With frmEditor_Crafting
                    If Not .Visible Then
                        Editor = EDITOR_CRAFTING
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_CRAFTING
                            .lstIndex.Items.Add(i & ": " & Trim$(Crafting(i).Name))
                        Next

                        .cmbItemReq.Items.Clear()
                        .cmbItemReward.Items.Clear()
                        .cmbItemReq.Items.Add("None")
                        .cmbItemReward.Items.Add("None")
                        ' Both item combos get the same labels, with "None" at index 0, so the
                        ' combo index equals the item id.
                        For i = 1 To MAX_ITEMS
                            .cmbItemReq.Items.Add(i & ": " & Item(i).Name)
                            .cmbItemReward.Items.Add(i & ": " & Item(i).Name)
                        Next

                        .Show()
                        .lstIndex.SelectedIndex = 0
                        CraftingEditorInit()
                    End If
                End With
                InitCraftingEditor = False
            End If

            ' Maptoponja
            If InitMapTopoEditor Then
                With frmEditor_MapTopo
                    If Not .Visible Then
                        Editor = EDITOR_MAPTOPO
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_MAP_TOPO
                            .lstIndex.Items.Add(i & ": " & Trim(MapTopo(i).Name))
                        Next
                        .cmbItem.Items.Clear()
                        .cmbItem.Items.Add("Ninguno")
                        ' Every item slot is listed after "Ninguno", including unnamed ones, so
                        ' ids line up with combo indexes.
                        For i = 1 To MAX_ITEMS
                            .cmbItem.Items.Add(i & ": " & Item(i).Name)
                        Next

                        .Show()
                        .lstIndex.SelectedIndex = 0
                        MapTopoEditorInit()
                    End If
                End With
                InitMapTopoEditor = False
            End If

            ' frames engine
            If InitFramesEditor Then
                With frmFrames
                    If Not .Visible Then
                        Editor = EDITOR_FRAMES
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_FRAME
                            ' Frames follow the usual order of list, show, first selection and
                            ' init.
                            .lstIndex.Items.Add(i & ": " & Trim$(Frames(i).Name))
                        Next
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        FramesEditorInit()
                    End If
                End With
                InitFramesEditor = False
            End If

            ' Font Editor
            If InitFontEditor Then
                With frmEditor_Font
                    If Not .Visible Then
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_FONT
                            .lstIndex.Items.Add(String.Format("#{0} {1}", i, Trim(FontData(i).Name)))
                        Next
                        .cmbFont.Items.Clear()
                        ' 256 alphabet names are listed from index 0, so the combo index equals
                        ' the alphabet number.
                        For i = 0 To 255
                            .cmbFont.Items.Add(GetAlphabethName(i))
                        Next
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        FontEditorInit()
                    End If
                End With
                InitFontEditor = False
            End If

            ' Worlds
            If initWorldEditor Then
                With frmEditor_World
                    If Not .Visible Then
                        .lstIndex.Items.Clear()
                        For i = 1 To MaxWorld
                            ' The world list and map combo are filled before the form is shown;
                            ' the map combo has "None" at index 0.
                            .lstIndex.Items.Add("#" & i & " " & World(i).Name)
                        Next
                        .cmbMap.Items.Clear()
                        .cmbMap.Items.Add("None")
                        For i = 1 To MAX_MAPS
                            .cmbMap.Items.Add("#" & i & " " & AdminInfo.Map(i))
                        Next
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        WorldEditorInit()
                    End If
                End With
                initWorldEditor = False
            End If


            ' GUI Editor
            If InitGUIEditor Then
                With frmEditor_UI
                    If Not .Visible Then
                        Editor = EDITOR_GUI
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_GUI
                            .lstIndex.Items.Add(i & ": " & Trim$(GUIWindow(i).Name))
                        Next
                        .cmbUIName.Items.Clear()
                        ' The UI name combo holds 1001 entries. Indexes 0 to 760 take the Lang
                        ' enum name of the same value, and the rest read "Unnamed", so the combo
                        ' index equals the Lang value.
                        For i = 0 To 1000
                            If i < 761 Then
                                .cmbUIName.Items.Add([Enum].GetName(GetType(Lang), i))
                            Else
                                .cmbUIName.Items.Add("Unnamed")
                            End If

                        Next
                        .cmbZoomResolution.Items.Clear()
                        ' The nine resolution presets, 0 to 8, are shown as "WxH", so the combo
                        ' index equals the resolution index.
                        For i = 0 To 8
                            .cmbZoomResolution.Items.Add(String.Format("{0}x{1}", SetScreenResolution(i).x, SetScreenResolution(i).y))
                        Next
                        .Show()
                        .lstIndex.SelectedIndex = 0
                        GUIEditorInit()
                    End If
                End With
                InitGUIEditor = False
            End If

            ' Moral Editor
            If InitMoralEditor Then
                With frmMap_Moral
                    If Not .Visible Then
                        Editor = EDITOR_MORAL
                        .lstIndex.Items.Clear()
                        ' Moral entries are listed up to one below MAX_MORAL.
                        For i = 1 To MAX_MORAL - 1
                            .lstIndex.Items.Add(i & ": " & Trim$(Moral(i).name))
                        Next

                        .cmbRanking.Items.Clear()
                        .cmbRanking.Items.Add("Ninguno")
                        ' "Ninguno" takes index 0, so rank value i sits at combo index i + 1.
                        For i = 0 To GetEnumMax(Of MapRankEnum)()
                            .cmbRanking.Items.Add(String.Format("#{0} {1}", i, GetEnumName(i, GetType(MapRankEnum))))
                        Next

                        .Show()
                        .lstIndex.SelectedIndex = 0
                        MoralEditorInit()
                    End If
                End With
                InitMoralEditor = False
            End If

            'npc
            If InitNPCEditor Then
                With frmNpc
                    If Not .Visible Then
                        Editor = EDITOR_NPC
                        ' The health box accepts any positive Integer.
                        .numHealth.Maximum = Integer.MaxValue
                        .cmbSwitchVariable.Items.Clear()
                        .cmbSwitchVariable.Items.Add("Ninguno")
                        .cmbRequireVar.Items.Clear()
                        .cmbRequireVar.Items.Add("Ninguno")
                        ' Both variable combos get identical labels in one pass, so they share the
                        ' same index-to-variable mapping.
                        For i = 1 To 100
                            .cmbRequireVar.Items.Add(String.Format("{0}: {1}", i, ConditionVars(i)))
                            .cmbSwitchVariable.Items.Add(String.Format("{0}: {1}", i, ConditionVars(i)))
                        Next
                        .cmbCardNum.Items.Clear()
                        .cmbCardNum.Items.Add("Ninguno")
                        .cmbLight.Items.Clear()
                        .cmbLight.Items.Add("Ninguno")

                        .cmbQuestList.Items.Clear()
                        .cmbQuestList.Items.Add("Ninguno")
                        For i = 1 To MAX_QUESTS
                            .cmbQuestList.Items.Add(String.Format("{0}: {1}", i, Quest(i).Name))
                        Next

                        .cmbBehaviour.Items.Clear()
                        ' The behaviour and category combos have no "None" entry, so their combo
                        ' index equals the enum value.
                        For i = 0 To GetEnumMax(Of NpcRec.NpcBehaviour)()
                            .cmbBehaviour.Items.Add(GetNewEnumName(Of NpcRec.NpcBehaviour)(i))
                        Next
                        .cmbType.Items.Clear()
                        For i = 0 To 2
                            .cmbType.Items.Add(GetEnumName(i, GetType(_NpcType)))
                        Next

                        .cmbScript.Items.Clear()
                        .cmbScript.Items.Add("Ninguno")
                        For i = 1 To 5
                            .cmbScript.Items.Add(GetNewEnumName(Of _NpcScript)(i))
                        Next

                        .cmbCategory.Items.Clear()
                        For i = 0 To GetEnumMax(Of _NpcCategory)()
                            .cmbCategory.Items.Add(GetNewEnumName(Of _NpcCategory)(i))
                        Next

                        .cmbWeakThanType.Items.Clear()
                        .cmbWeakThanType.Items.Add("Ninguno")
                        ' With "Ninguno" at 0, values 1 to one past the enum's maximum are listed.
                        For i = 1 To GetEnumMax(Of _WeakThanType)() + 1
                            .cmbWeakThanType.Items.Add(String.Format("{0}: {1}", i, GetNewEnumName(Of _WeakThanType)(i)))
                        Next

                        FillComboBox(.cmbProjectile, Projectil)
                        FillComboBox(.cmbTileEffect, Projectil)

                        .cmbConditions.Items.Clear()
                        .cmbConditions.Items.Add("Ninguno")

                        For i = 1 To 500
                            .cmbConditions.Items.Add("#" & i & " " & Condition(i).Name)
                        Next

                        ' Editor Prepare
                        .cmbAnimation.Items.Clear()
                        .cmbAnimation.Items.Add("Ninguno")
                        For i = 1 To 255
                            .cmbAnimation.Items.Add(String.Format("{0}: {1}", i, Animation(i).Name))
                        Next

                        .lstIndex.Items.Clear()
                        .cmbSpawnAtDeath.Items.Clear()
                        .cmbSpawnAtDeath.Items.Add("Ninguno")
                        ' Mono's DomainUpDown keeps its selected index through Items.Clear and moves
                        ' it one on with each Add, so on a reopen the refilled list would hold it past
                        ' its end, and NpcEditorInit's SelectedIndex would throw. It is let go first.
                        .dudNpcRequiredId.SelectedIndex = -1
                        .dudNpcRequiredId.Items.Clear()
                        .dudNpcRequiredId.Items.Add("Ninguno")

                        For i = 1 To 500
                            ' IIf returns Object, hence the CStr. A boss shows as "7:
                            ' (Boss)Dragon", and the other two lists show the plain name.
                            Dim Boss As String = CStr(IIf(Npc(i).bool(_NpcBool.IsBoss), "(Boss)", ""))
                            .lstIndex.Items.Add(String.Format("{0}: {1}{2}", i, Boss, Npc(i).name))
                            .cmbSpawnAtDeath.Items.Add(String.Format("{0}: {1}", i, Npc(i).name))
                            .dudNpcRequiredId.Items.Add(String.Format("{0}: {1}", i, Npc(i).name))
                        Next i

                        'Loot
                        .dudDeathAnimation.SelectedIndex = -1
                        .dudDeathAnimation.Items.Clear()
                        .dudDeathAnimation.Items.Add("Ninguno")
                        For i = 1 To MAX_ANIMATION
                            .dudDeathAnimation.Items.Add(String.Format("{0}: {1}", i, Animation(i).Name))
                        Next

                        ' Loot Item
                        .cmbItem.Items.Clear()
                        .cmbItem.Items.Add("Ninguno")
                        For i = 1 To MAX_ITEMS
                            .cmbItem.Items.Add(String.Format("{0}: {1}", i, Item(i).Name))
                        Next
                        For i = 1 To MAX_CARDS
                            .cmbCardNum.Items.Add(String.Format("{0}: {1}", i, Card(i).Name))
                        Next

                        ' Lights 1 to 35 follow "Ninguno" in the light combo.
                        For i = 1 To 35
                            .cmbLight.Items.Add(String.Format("{0}: {1}", i, Light(i).Name))
                        Next

                        ' Awards
                        .cmbAchievements.Items.Clear()
                        .cmbAchievements.Items.Add("Ninguno")
                        For i = 1 To MAX_NEWAWARDS - 1
                            .cmbAchievements.Items.Add(String.Format("{0}: {1}", i, Awards(i).Name))
                        Next

                        .Show()
                        .lstIndex.SelectedIndex = 0
                        ' The sprite scrollbar is bounded by the loaded npc graphics count, set
                        ' after Show and before NpcEditorInit.
                        .scrlSprite.Maximum = GraphicFiles(MyTexture.npc).Max
                        NpcEditorInit()
                    End If
                End With
                InitNPCEditor = False
            End If

            ' Spell Editor
            If InitSpellEditor Then
                With frmSpell
                    If Not .Visible Then
                        Editor = EDITOR_SPELL
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_SPELL
                            .lstIndex.Items.Add(String.Format("{0}: {1}", i, Trim$(Spell(i).Name)))
                        Next
                        .cmbType.Items.Clear()
                        ' Spell types 0 to 24 are listed with no "None", so the combo index equals
                        ' the type value.
                        For i = 0 To 24
                            .cmbType.Items.Add(String.Format("{0}: {1}", i, GetEnumName(i, GetType(SpellType))))
                        Next

                        ' One call fills both the master and the spell link combos from the spell
                        ' data.
                        FillComboBox(New ComboBox() {.cmbMaster, .cmbSpellLink}, Spell)
                        FillComboBox(.cmbMasterCard, Card)
                        FillComboBox(.cmbMasterStar, Item)

                        .cmbFrameCast.Items.Clear()
                        .cmbFrameCast.Items.Add("Ninguno")
                        .cmbFrame.Items.Clear()
                        .cmbFrame.Items.Add("Ninguno")
                        For i = 1 To MAX_FRAME
                            .cmbFrame.Items.Add(String.Format("{0}: {1}", i, Frames(i).Name))
                            .cmbFrameCast.Items.Add(String.Format("{0}: {1}", i, Frames(i).Name))
                        Next

                        .cmbProjectil.Items.Clear()
                        .cmbProjectil.Items.Add("Ninguno")
                        For i = 1 To MAX_PROJECTILES
                            ' Projectiles are listed only up to the first unnamed one.
                            If Projectil(i).Name = "" Then Exit For
                            .cmbProjectil.Items.Add(String.Format("{0}: {1}", i, Projectil(i).Name))
                        Next
                        ' Buff type
                        .cmbBuffType.Items.Clear()
                        .cmbBuffType.Items.Add("Ninguno")
                        For i = 1 To 36
                            .cmbBuffType.Items.Add(GetEnumName(i, GetType(BuffType)))
                        Next

                        ' Chance system
                        .cmbChanceType.Items.Clear()
                        .cmbChanceType.Items.Add("Ninguno")
                        For i = 1 To 6
                            .cmbChanceType.Items.Add(GetEnumName(i, GetType(MySpellChanceType)))
                        Next

                        .cmbAchievement.Items.Clear()
                        .cmbAchievement.Items.Add("Ninguno")
                        For i = 1 To MAX_NEWAWARDS - 1
                            ' Achievements stop at the first unnamed award, so combo index i maps
                            ' to award i only up to that gap.
                            If Awards(i).Name = "" Then Exit For
                            .cmbAchievement.Items.Add(String.Format("{0}: {1}", i, Awards(i).Name))
                        Next


                        .Show()
                        .lstIndex.SelectedIndex = 0
                        SpellEditorInit()
                    End If
                End With
                InitSpellEditor = False
            End If

            ' Shop Editor
            If InitShopEditor Then
                With frmShop
                    If Not .Visible Then
                        Editor = EDITOR_SHOP
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_SHOP
                            .lstIndex.Items.Add(i & ": " & Trim$(Shop(i).Name))
                        Next

                        .cmbPriceItem.Items.Clear()
                        .cmbPriceItem.Items.Add("Ninguno")
                        For i = 1 To MAX_ITEMS
                            .cmbPriceItem.Items.Add(i & ": " & Trim$(Item(i).Name))
                        Next

                        .cmbType.Items.Clear()
                        ' Shop types are listed from 0 with no "None" entry.
                        For i = 0 To GetEnumMax(Of ShopType)()
                            .cmbType.Items.Add(GetEnumName(i, GetType(ShopType)))
                        Next

                        .Show()
                        .lstIndex.SelectedIndex = 0
                        ShopEditorInit()
                    End If
                End With
                InitShopEditor = False
            End If

            ' Animation Editor
            If InitAnimationEditor Then
                With frmAnimation
                    If Not .Visible Then
                        Editor = EDITOR_ANIMATION
                        .lstIndex.Items.Clear()
                        For i = 1 To MAX_ANIMATION
                            .lstIndex.Items.Add(String.Format("{0}: {1}", i, Animation(i).Name))
                        Next

                        .Show()
                        .lstIndex.SelectedIndex = 0
                        AnimationEditorInit()
                    End If
                End With
                InitAnimationEditor = False
            End If

            ' Editor Maping #Movido
            If Editor = EDITOR_ANIMATION Then EditorAnim_DrawAnim()

            ' The loading form's visibility is synced from frmloadvisible, and only when it
            ' differs.
            If frmloadvisible <> frmLoad.Visible Then
                frmLoad.Visible = frmloadvisible
            End If

        Catch exception As Exception
            ' Errors from any section end up here.
            GetExceptionInfo(exception, "", False)
        End Try
    End Sub

End Module
