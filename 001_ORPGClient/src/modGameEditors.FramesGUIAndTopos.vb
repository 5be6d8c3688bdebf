' Backs the client's content editors: it loads the selected frame record into the frames form,
' resets the per-editor "changed" flag arrays, creates missing frame data files, and commits or
' discards edits when an editor closes. SaveEditorData is the shared exit path: with OK it saves
' or sends only entries whose changed flag is set, otherwise it clears the local data (restoring
' cached GUI and frame arrays where kept) and calls SendRequestData with the editor type. Either
' way it reallocates that editor's flag array and resets Editor to 0. FramesEditorInit flags the
' frame it shows as changed, so every frame viewed in the editor is saved on OK.
' SetScreenResolution and SetCamera turn the chosen resolution and zoom into visible tile counts
' and pixel sizes.
Imports SFML.Graphics

Partial Module modGameEditors

#Region "Editors"
    ''' <summary>
    ''' Does nothing while the frames form is hidden; otherwise it copies every field of the
    ''' selected frame into the matching form control.
    ''' </summary>
    Public Sub FramesEditorInit()
        Try
            If frmFrames.Visible = False Then Exit Sub
            ' The list is zero-based and Frames is used from index 1, so list row 0 maps to
            ' Frames(1); with no selection SelectedIndex is -1 and EditorIndex becomes 0.
            EditorIndex = frmFrames.lstIndex.SelectedIndex + 1

            With frmFrames
                ' Trim$ strips the surrounding spaces from the stored name, so padding is not
                ' shown in the text box.
                .txtName.Text = Trim$(Frames(EditorIndex).Name)

                .scrlGUIPic.Value = Frames(EditorIndex).Pic
                .scrlFrame1.Value = Frames(EditorIndex).Frame1
                .scrlFrame2.Value = Frames(EditorIndex).Frame2
                .scrlFrame3.Value = Frames(EditorIndex).Frame3
                .scrlFrame4.Value = Frames(EditorIndex).Frame4
                ' Timer values are numbers assigned to Text, so they are converted to strings
                ' here.
                .txtTimer1.Text = Frames(EditorIndex).Timer1
                .txtTimer2.Text = Frames(EditorIndex).Timer2
                .txtTimer3.Text = Frames(EditorIndex).Timer3
                .txtTimer4.Text = Frames(EditorIndex).Timer4
                .scrlPFrame1.Value = Frames(EditorIndex).PFrame1
                .scrlPFrame2.Value = Frames(EditorIndex).PFrame2
                .scrlPFrame3.Value = Frames(EditorIndex).PFrame3
                .scrlPFrame4.Value = Frames(EditorIndex).PFrame4
                .scrlLeft1.Value = Frames(EditorIndex).Left1
                .scrlLeft2.Value = Frames(EditorIndex).Left2
                .scrlLeft3.Value = Frames(EditorIndex).Left3
                .scrlLeft4.Value = Frames(EditorIndex).Left4
                ' Both flags are stored as numbers: only the value 1 checks the box, and any other
                ' value leaves it unchecked.
                If Frames(EditorIndex).KillPaperdoll = 1 Then .chkKillPaperdoll.Checked = True Else .chkKillPaperdoll.Checked = False
                If Frames(EditorIndex).PaperCheck = 1 Then .chkPaperdolls.Checked = True Else .chkPaperdolls.Checked = False
                .scrlPaperdoll.Value = Frames(EditorIndex).Paperdoll
            End With
            ' Setting the flag on load means SaveEditorData will write this frame on OK even if no
            ' field was edited.
            Frames_Changed(EditorIndex) = True
        Catch ex As Exception
            ' Errors are reported through GetExceptionInfo and swallowed, so the form can be left
            ' partly filled.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub ClearChanged_Frames()
        For I = 1 To MAX_FRAME
            Frames_Changed(I) = False
        Next I
        ' ReDim without Preserve allocates a new array for indices 0..MAX_FRAME with every entry
        ' False.
        ReDim Frames_Changed(MAX_FRAME)
    End Sub

    ''' <summary>
    ''' Calls SaveFrames only for indices 1 to MAX_FRAME whose .dat file is absent under data
    ''' files\data\frames; existing files are not touched.
    ''' </summary>
    Public Sub CheckFrames()
        For x = 1 To MAX_FRAME
            If Not FileExist(GetAppPath & "\data files\data\frames\frame" & x & ".dat") Then
                SaveFrames(x)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pattern as the other ClearChanged routines: after the ReDim, GUI_Changed is a new array
    ''' for 0..MAX_GUI with every entry False.
    ''' </summary>
    Public Sub ClearChanged_GUI()
        For I = 1 To MAX_GUI
            GUI_Changed(I) = False
        Next
        ReDim GUI_Changed(MAX_GUI)
    End Sub

    Public Sub ClearGUIs()
        For I = 1 To MAX_GUI
            clearGUI(I)
        Next
    End Sub

    Public Sub ClearChanged_Moral()
        For I = 1 To MAX_MAPMORAL
            Moral_Changed(I) = False
        Next
        ReDim Moral_Changed(MAX_MAPMORAL)
    End Sub

    Public Sub ClearChanged_Card()
        Dim i As Integer

        For i = 1 To MAX_CARDS
            Card_Changed(i) = False
        Next
        ReDim Card_Changed(MAX_CARDS)
    End Sub

    ''' <summary>
    ''' EDITOR_TYPE selects the editor being closed and OK chooses commit or discard. ForceClose
    ''' matters only for the quest talk, puzzle and minigame editors, which otherwise stay visible.
    ''' Neither ByRef argument is changed here.
    ''' </summary>
    Public Sub SaveEditorData(ByRef EDITOR_TYPE As Byte, ByRef OK As Boolean, Optional ForceClose As Boolean = False)
        Dim i As Integer

        Try
            Select Case EDITOR_TYPE
                Case EDITOR_MAPTOPO
                    If OK Then
                        ' Map topos use a literal bound of 50 rather than a constant; the ReDim
                        ' below, ClearMapTopos and ClearChanged_MapTopo use the same 50, so all
                        ' four must change together.
                        For i = 1 To 50
                            If MapTopo_Changed(i) Then
                                SendSaveMapTopo(i)
                            End If
                        Next
                    Else
                        ClearMapTopos()
                    End If
                    ReDim MapTopo_Changed(50)
                    frmEditor_MapTopo.Visible = False

                Case EDITOR_LANGUAGE
                    If OK Then
                        Save_FileLanguage()
                    Else
                        Load_FileLanguage()
                    End If
                    frmEditor_Language.Visible = False

                Case EDITOR_MAPANIMATION
                    If OK Then
                        ' Map animations, languages and quest talk are saved or reloaded as a
                        ' whole file, so they keep no per-entry changed flags.
                        SaveAllMapAnimation()
                    Else
                        LoadMapAnimation()
                    End If
                    frmEditor_MapAnimation.Visible = False

                Case EDITOR_GUI
                    If OK Then
                        ' Windows that were not edited are put back from CacheGUIWindow before
                        ' File_SaveUI, so only flagged windows keep their edits. Buttons are saved
                        ' whole.
                        For i = 1 To MAX_GUI
                            If Not GUI_Changed(i) Then GUIWindow(i) = CacheGUIWindow(i)
                        Next
                        File_SaveUI()
                        File_SaveButton()
                    Else
                        ClearGUIs()
                        ' Array assignment shares the reference, so GUIWindow and Buttons become
                        ' the cached arrays; setting the cache variables to Nothing below only
                        ' drops those names.
                        GUIWindow = CacheGUIWindow
                        Buttons = CacheButtons
                    End If
                    ' On both paths the caches end as Nothing, so they hold nothing until set
                    ' again.
                    CacheButtons = Nothing
                    CacheGUIWindow = Nothing
                    ReDim GUI_Changed(MAX_GUI)
                    frmEditor_UI.Visible = False

                Case EDITOR_SPELL
                    If OK Then
                        For i = 1 To MAX_SPELL
                            If Spell_Changed(i) Then
                                SendSaveSpell(i)
                            End If
                        Next
                    Else
                        ClearAllSpell()
                    End If
                    ReDim Spell_Changed(MAX_SPELL)
                    frmSpell.Visible = False

                Case EDITOR_SHOP
                    If OK Then
                        For i = 1 To MAX_SHOP
                            If Shop_Changed(i) Then
                                SendSaveShop(i)
                            End If
                        Next
                    Else
                        ClearAllShop()
                    End If
                    ReDim Shop_Changed(MAX_SHOP)
                    frmShop.Visible = False

                Case EDITOR_RESOURCE
                    If OK Then
                        For i = 1 To MAX_RESOURCE
                            If Resource_Changed(i) Then
                                SendSaveResource(i)
                            End If
                        Next
                    Else
                        ClearResources()
                    End If
                    ReDim Resource_Changed(MAX_RESOURCE)
                    frmResource.Visible = False

                Case EDITOR_QUESTTALK
                    If OK Then
                        SaveFileQuestTalk()
                    Else
                        LoadFileQuestTalk()
                    End If
                    ' The quest talk editor closes only when ForceClose is True.
                    If ForceClose = True Then
                        frmEditor_QuestTalk.Visible = False
                    End If

                Case EDITOR_QUEST
                    If OK Then
                        For i = 1 To MAX_QUESTS
                            If Quest_Changed(i) Then
                                Send_SaveQuest(i)
                            End If
                        Next
                    Else
                        ' Quests are cleared one index at a time instead of through a bulk clear
                        ' routine.
                        For i = 1 To MAX_QUESTS
                            ClearQuest(i)
                        Next
                    End If
                    ReDim Quest_Changed(MAX_QUESTS)
                    frmQuest.Visible = False

                Case EDITOR_PROJECTIL
                    If OK Then
                        For i = 1 To MAX_PROJECTILES
                            If Projectil_Changed(i) Then
                                SendSaveProjectil(i)
                            End If
                        Next
                    Else
                        ClearProjectiles()
                    End If
                    ReDim Projectil_Changed(MAX_PROJECTILES)
                    frmProjectile.Visible = False

                Case EDITOR_NPC
                    If OK Then
                        For i = 1 To MAX_NPC
                            If NPC_Changed(i) Then
                                SendSaveNpc(i)
                            End If
                        Next
                    Else
                        ClearNpcs()
                    End If
                    ReDim NPC_Changed(MAX_NPC)
                    frmNpc.Visible = False

                Case EDITOR_MORAL
                    ' The OK test sits inside the loop here, but the result matches the other
                    ' editors: flagged entries are sent on OK, and every entry is cleared on
                    ' cancel.
                    For i = 1 To MAX_MAPMORAL
                        If OK Then
                            If Moral_Changed(i) Then
                                Send_SaveMoral(i)
                            End If
                        Else
                            ClearMoral(i)
                        End If
                    Next
                    ReDim Moral_Changed(MAX_MAPMORAL)
                    frmMap_Moral.Visible = False

                Case EDITOR_FRAMES
                    ' Frames are written locally with SaveFrames rather than sent, one call per
                    ' flagged index.
                    If OK Then
                        For i = 1 To MAX_FRAME
                            If Frames_Changed(i) Then
                                SaveFrames(i)
                            End If
                        Next
                    Else
                        ' On cancel the edited array is cleared and then replaced by the copy held
                        ' in CacheFrames.
                        ClearFrames()
                        Frames = CacheFrames
                    End If
                    CacheFrames = Nothing
                    ReDim Frames_Changed(MAX_FRAME)
                    frmFrames.Visible = False

                Case EDITOR_CRAFTING
                    For i = 1 To MAX_CRAFTING
                        If Not OK Then
                            ClearCrafting(i)
                        Else
                            If Crafting_Changed(i) Then
                                Send_SaveCrafting(i)
                            End If
                        End If
                    Next
                    ReDim Crafting_Changed(MAX_CRAFTING)
                    frmEditor_Crafting.Visible = False

                Case EDITOR_CONDITION
                    For i = 1 To MAX_CONDITION
                        If OK Then
                            If Condition_Changed(i) Then
                                SendSaveCondition(i)
                            End If
                        Else
                            ClearCondition(i)
                        End If
                    Next
                    ' Condition variables are sent once, after the per-condition loop, and only on
                    ' OK.
                    If OK Then
                        Send_SaveConditionVar()
                    End If
                    frmEditor_Condition.Visible = False
                    ReDim Condition_Changed(MAX_CONDITION)

                Case EDITOR_ITEM
                    For i = 1 To MAX_ITEMS
                        If OK Then
                            If Item_Changed(i) Then
                                SendSaveItem(i)
                            End If
                        Else
                            ClearItem(i)
                        End If
                    Next
                    frmItem.Visible = False
                    ReDim Item_Changed(MAX_ITEMS)

                Case EDITOR_CARD
                    For i = 1 To MAX_CARDS
                        If OK Then
                            If Card_Changed(i) Then
                                SendSaveCard(i)
                            End If
                        Else
                            ClearCard(i)
                        End If
                    Next
                    frmEditor_Card.Visible = False
                    ReDim Card_Changed(MAX_CARDS)
                Case EDITOR_ANIMATION

                    For i = 1 To MAX_ANIMATION
                        If OK Then

                            If Animation_Changed(i) Then
                                SendSaveAnimation(i)
                            End If
                        Else
                            ClearAnimation(i)
                        End If
                    Next
                    ReDim Animation_Changed(MAX_ANIMATION)
                    frmAnimation.Visible = False

                Case EDITOR_PUZZLE
                    For i = 1 To MaxPuzzles
                        If OK Then
                            If Puzzle_Changed(i) Then
                                SendSavePuzzle(i)
                            End If
                        Else
                            ClearPuzzle(i)
                        End If
                    Next
                    If ForceClose Then
                        frmEditor_Puzzles.Visible = False
                    End If
                    ReDim Puzzle_Changed(MaxPuzzles)

                Case EDITOR_MINIGAME
                    If OK Then
                        ' A new Minigame instance is created for each save or load call.
                        Call New Minigame().save()
                    Else
                        Call New Minigame().load()
                    End If
                    If ForceClose Then
                        frmEditor_Minigame.Visible = False
                    End If
            End Select

            ' On cancel this runs for every editor type, after the local data has been cleared or
            ' reloaded above.
            If OK = False Then
                SendRequestData(EDITOR_TYPE)
            End If

            ' Reached only when no exception occurs; after an error Editor keeps its previous
            ' value.
            Editor = 0
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub ClearMapTopos()
        For i = 1 To 50
            ClearMapTopo(i)
        Next i
    End Sub

    Public Sub ClearChanged_MapTopo()
        For i = 1 To 50
            MapTopo_Changed(i) = False
        Next i
        ReDim MapTopo_Changed(50)
    End Sub

    ''' <summary>
    ''' Values above 8 return Nothing; the Resolution table is loaded on the first call that finds
    ''' it empty.
    ''' </summary>
    Public Function SetScreenResolution(ByVal resType As Byte) As Vector2
        If resType < 0 Or resType > 8 Then Return Nothing
        If IsNothing(Resolution) Then Load_Resolution()
        Return Resolution(resType)
    End Function

    ''' <summary>
    ''' Computes how many tiles fit on screen at the current zoom, then derives the half-screen
    ''' offsets and full view size in pixels. Example with GameZoom 1 at 1024x768: MAX_MAPX 31,
    ''' MAX_MAPY 23, HalfX 512, HalfY 384, ScreenX 1024, ScreenY 768.
    ''' </summary>
    Public Sub SetCamera()
        Dim MAX_MAPX_INT As Byte
        Dim MAX_MAPY_INT As Byte

        ' The reference tile counts come from a 1024x768 layout at the current zoom, or are fixed
        ' at 31 and 23 above 1920x1080.
        If ScreenWidth > 1920 Then
            MAX_MAPX_INT = Int(31)
        Else
            MAX_MAPX_INT = Int((1024 / (32 * GameZoom)) - 1)
        End If
        If ScreenHeight > 1080 Then
            MAX_MAPY_INT = Int(23)
        Else
            MAX_MAPY_INT = Int((768 / (32 * GameZoom)) - 1)
        End If
        ' Tile counts are the screen size divided by the scaled 32-pixel tile, less one, because
        ' they are used as highest indices.
        MAX_MAPX = (ScreenWidth / (32 * GameZoom)) - 1
        MAX_MAPY = (ScreenHeight / (32 * GameZoom)) - 1
        ' If the screen shows fewer tiles than the reference but the map is exactly the reference
        ' width, the view is widened to the whole map once the screen is wider than 960. Example
        ' at zoom 1: width 992 gives 30, and Map.MaxX 31 raises it to 31.
        If MAX_MAPX < MAX_MAPX_INT AndAlso Map.MaxX = MAX_MAPX_INT Then
            If ScreenWidth > 960 Then MAX_MAPX = Map.MaxX
        End If
        ' Same rule for height, applied only when the screen is taller than 640.
        If MAX_MAPY < MAX_MAPY_INT AndAlso Map.MaxY = MAX_MAPY_INT Then
            If ScreenHeight > 640 Then MAX_MAPY = Map.MaxY
        End If
        ' Integer division halves the tile count, rounding down: MAX_MAPY 24 gives 25 \ 2 = 12, so
        ' HalfY is 384 at zoom 1.
        HalfY = (((MAX_MAPY + 1) \ 2) * (32 * GameZoom))
        HalfX = (((MAX_MAPX + 1) \ 2) * (32 * GameZoom))
        ScreenY = (MAX_MAPY + 1) * (32 * GameZoom)
        ScreenX = (MAX_MAPX + 1) * (32 * GameZoom)
    End Sub

#End Region

End Module
