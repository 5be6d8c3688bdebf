' Drives the in-game staff editor window, whose four tabs are a quest-dialog translator, an NPC
' sound preview, an item art preview and a wiki viewer. Each Open routine shows the shared form,
' switches to its tab, shows only that tab's group box and fills the combo boxes. DrawStaffEditor
' runs as part of the game's drawing and previews the selected tab. When the form is hidden it
' draws the player-inspection panel instead. Translations live in Local_Translator, one record per
' quest, read from and written to JSON files. SoundNpcList maps combo positions to NPC numbers,
' and both the sound tab and the wiki tab rebuild it.
Imports System.IO

Module modStaff

#Region "Globals"

    ''' <summary>
    ''' Indexed by quest number 1..255, the same index the Quest array uses here, and loaded from
    ''' the translator JSON files. Slot 0 is never filled by this module.
    ''' </summary>
    Public Local_Translator(255) As LocalTranslatorRec
    Public StaffTranslatorPrev As Boolean
    Public TranslatorPrevSide As Boolean
    Public SoundPrevAnimation As Boolean
    ''' <summary>
    ''' Compacted list of NPC numbers: entry k belongs to combo entry k, and entry 0 stays 0 so the
    ''' leading "None" entry maps to no NPC. OpenSoundEditor and OpenWikiEditor each rebuild it with
    ''' a different filter, so the editor opened last decides what the indices mean.
    ''' </summary>
    Public SoundNpcList(500) As Integer
    Public ArtPrevSprite As Boolean
    ''' <summary>
    ''' Quest number currently edited in the translator, equal to the list position plus one. Values
    ''' of 0 or below make SetTranslatedDialog and the translator preview do nothing.
    ''' </summary>
    Public StaffEditorIndex As Integer
    Public ReportedList(300) As String
    Public ModerationPanel As Boolean
    Public OXQuestion(255) As String
    Public ReportCount As Integer

    Public ShowInspectPlayer As Boolean
    Public InspectPlayerName As String
    ''' <summary>
    ''' Slots 1..49 are drawn, and slot 0 is skipped. DrawInspectPlayer picks its layout from the
    ''' array's upper bound.
    ''' </summary>
    Public InspectPlayerInv(49) As clsItem.InventorySlot
    ''' <summary>
    ''' Two counters drawn as right-aligned numbers by the inspection panel.
    ''' </summary>
    Public InspectPlayerSkulls(1) As Long
#End Region

#Region "Types"

    Public Structure LocalStatsRec
        Dim Day As Byte
        Dim PlayedExperience As Long
        Dim PlayedSeconds As Long
        Dim PlayerCount As Integer
        Dim QuestCount As Integer
    End Structure

    ''' <summary>
    ''' Translation record saved as JSON. ODialog holds the introduction text. SDialog and EDialog
    ''' hold each task's start and end text, indexed like the dialog combo (1..10 for tasks).
    ''' </summary>
    Public Structure LocalTranslatorRec
        Dim ODialog As String
        Dim SDialog() As String
        Dim EDialog() As String
    End Structure

#End Region

#Region "Translator"

    Public Sub OpenTranslationEditor()
        Dim i As Integer

        ' Loads only quests whose file exists. The other records keep whatever they held before,
        ' which may be empty arrays.
        For i = 1 To 255
            If FileExist($"{GetAppPath()}\editor\translator\quest{i}.json") Then
                LoadTranslation(i)
            End If
        Next

        With frmEditor_Staff
            .Show()
            .TabControl1.SelectedIndex = 0
            .gpbTranslator.Visible = True
            .gpbSound.Visible = False
            .gpbArt.Visible = False
            .gpbWiki.Visible = False

            .cmbSelDialog.Items.Clear()
            ' Combo index 0 is the introduction and indices 1..10 are tasks 1..10, so the selected
            ' index doubles as the task and array index everywhere else.
            .cmbSelDialog.Items.Add("Introduccion")

            For i = 1 To 10
                .cmbSelDialog.Items.Add($"{i}: Tarea")
            Next

            .lstIndex.Items.Clear()
            For i = 1 To 255
                .lstIndex.Items.Add(i & ": " & Quest(i).ESName)
                ' Runs after loading because LoadTranslation replaces the whole record, and a file
                ' could bring shorter arrays or none. This guarantees indices 0..10 exist for
                ' every quest while keeping loaded text.
                ReDim Preserve Local_Translator(i).EDialog(10)
                ReDim Preserve Local_Translator(i).SDialog(10)
            Next i

            .cmbSelDialog.SelectedIndex = 0
            .lstIndex.SelectedIndex = 0

            ' Called last so the title, labels and text boxes read the selection that was just set
            ' to quest 1 and the introduction.
            TranslationEditorInit()
        End With

    End Sub

    Public Sub TranslationEditorInit()

        With frmEditor_Staff
            ' List position 0 holds quest 1, hence the +1. With nothing selected, SelectedIndex is
            ' -1 and this gives 0, which the later guards treat as no quest.
            StaffEditorIndex = .lstIndex.SelectedIndex + 1
            .Text = $"Editor de Traduccion - #{StaffEditorIndex} {Quest(StaffEditorIndex).ESName}/{Quest(StaffEditorIndex).Name}"

            ' The Spanish option selects the ES text of the quest. Otherwise the EN text is shown.
            Call SetTranslatedDialog(IIf(.optEspañol.Checked, MyLanguage.ES, MyLanguage.EN))

            .lblDialogNpc.Text = $"Encargado: {Npc(Quest(StaffEditorIndex).Owner).name}"

            Select Case Quest(StaffEditorIndex).Type

                Case QuestType.Normal
                    .lblDialogType.Text = "Tipo: Normal"

                Case Else
                    .lblDialogType.Text = "Tipo: Historia"

            End Select

        End With
    End Sub

    ''' <summary>
    ''' Fills the text boxes for the current quest and the combo selection. The original-language
    ''' text comes from Quest data, and the editable text comes from Local_Translator. It exits
    ''' early on no quest, an out-of-range language or no form.
    ''' </summary>
    Public Sub SetTranslatedDialog(Language As MyLanguage)
        If StaffEditorIndex <= 0 Then
            Exit Sub
        End If

        If Language < MyLanguage.ES Or Language > MyLanguage.EN Then
            Exit Sub
        End If

        If IsNothing(frmEditor_Staff) Then Exit Sub

        With frmEditor_Staff

            Dim index = .cmbSelDialog.SelectedIndex

            Select Case index
                'Intro
                Case 0
                    ' The introduction has only one text, so the end-dialog boxes are disabled
                    ' rather than hidden.
                    .txtEndDialog.Enabled = False
                    .txtOriginalEndDialog.Enabled = False

                    .txtOriginalDialog.Text = Quest(StaffEditorIndex).Story(Language)
                    .txtOriginalEndDialog.Text = ""

                    .txtStartDialog.Text = Local_Translator(StaffEditorIndex).ODialog
                    ' The end box still gets EDialog(0), which the resize in OpenTranslationEditor
                    ' guarantees exists.
                    .txtEndDialog.Text = Local_Translator(StaffEditorIndex).EDialog(.cmbSelDialog.SelectedIndex)

                Case Else

                    .txtEndDialog.Enabled = True
                    .txtOriginalEndDialog.Enabled = True

                    .txtOriginalDialog.Text = Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).StartQuote(Language)
                    .txtOriginalEndDialog.Text = Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).EndQuote(Language)

                    .txtStartDialog.Text = Local_Translator(StaffEditorIndex).SDialog(.cmbSelDialog.SelectedIndex)
                    .txtEndDialog.Text = Local_Translator(StaffEditorIndex).EDialog(.cmbSelDialog.SelectedIndex)

            End Select

            ' Labels the object the task refers to: an item name for item tasks, a spell name for
            ' spell tasks, or an NPC name for kill or talk tasks. Other task types leave the
            ' label's previous text in place.
            Select Case Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).order
                Case TaskType.GetItem, TaskType.KillItem, TaskType.READINGITEM
                    .lblName.Text = GetItemName(Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).Item)
                Case TaskType.GETSPELL
                    .lblName.Text = Spell(Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).SpellUse).Name
                Case TaskType.KILLNPC, TaskType.TALKTO
                    .lblName.Text = Npc(Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).Npc).name
            End Select

        End With

    End Sub

    Public Sub LoadTranslation(Index As Integer, Optional extraPath As String = "")
        Dim json = $"{GetAppPath()}\editor\translator\quest{Index}.json"

        ' Replaces the whole record for Index with the deserialized file, so arrays come back at
        ' whatever length the file stored.
        Local_Translator(Index) = LoadJSON(Of LocalTranslatorRec)(json)

    End Sub

    Public Sub SaveTranslation(Index As Integer)
        Dim path = $"{GetAppPath()}\editor\translator\quest{Index}.json"

        Try
            ' Writes to the same path LoadTranslation reads. A failure only shows a message box
            ' and is not passed on to the caller.
            SaveJSON(path, Local_Translator(Index))
        Catch ex As Exception
            MsgBox($"No se ha podido guardar el archivo quest{Index}.json")
        End Try

    End Sub
    ''' <summary>
    ''' Takes a snapshot of the quest's current text in one language into a separate file suffixed
    ''' _es or _en, so the editable quest{Index}.json is left untouched.
    ''' </summary>
    Public Sub SaveCacheTranslation(Index As Integer, Optional selectedLang As MyLanguage = MyLanguage.ES)
        Dim Tmp As New LocalTranslatorRec
        Dim path = $"{GetAppPath()}\editor\translator\quest{Index}_{IIf(selectedLang = MyLanguage.ES, "es", "en")}.json"
        Try
            Tmp.ODialog = Quest(Index).Story(selectedLang)

            ' Sized 0..10 to match the editor's records. Slot 0 stays empty because the
            ' introduction goes to ODialog.
            ReDim Tmp.SDialog(10)
            ReDim Tmp.EDialog(10)

            For i = 1 To 10
                Tmp.SDialog(i) = Quest(Index).Task(i).StartQuote(selectedLang)
                Tmp.EDialog(i) = Quest(Index).Task(i).EndQuote(selectedLang)
            Next

            SaveJSON(path, Tmp)

            MsgBox($"Guardaste el archivo quest {StaffEditorIndex}_{GetEnumName(selectedLang, GetType(MyLanguage)).ToLower()}.json con éxito")
        Catch ex As Exception
            MsgBox($"No se ha podido guardar el archivo quest{Index}.json")
        End Try
    End Sub

#End Region

#Region "Sounds"

    Public Sub OpenSoundEditor()
        With frmEditor_Staff
            .Show()
            .TabControl1.SelectedIndex = 1
            .gpbTranslator.Visible = False
            .gpbSound.Visible = True
            .gpbArt.Visible = False
            .gpbWiki.Visible = False

            Dim i As Integer
            Dim x As Integer

            ' Resetting the array before filling it clears entries from an earlier, longer list.
            ' For example, if only NPCs 4 and 9 have a sound, entries 1 and 2 become 4 and 9 and
            ' the rest are 0.
            ReDim SoundNpcList(500)

            For i = 1 To 500
                If Npc(i).int(NPCINT.Sound) > 0 Then
                    x = x + 1
                    SoundNpcList(x) = i
                End If
            Next

            .cmbSoundNpc.Items.Clear()
            .cmbSoundNpc.Items.Add("None")

            For i = 1 To x
                ' The "#" number is the list position, not the NPC number. The real NPC is found
                ' through SoundNpcList at the same index.
                .cmbSoundNpc.Items.Add("#" & i & " " & Npc(SoundNpcList(i)).name)
            Next
            .cmbSoundNpc.SelectedIndex = 0

            Call ReloadSounds()

            Call SoundEditorInit()
        End With
    End Sub

    Public Sub SoundEditorInit()
        With frmEditor_Staff
            ' Shows the combo position, which is 0 for "None".
            .Text = "Editor de Sonido - #" & .cmbSoundNpc.SelectedIndex
        End With

    End Sub

    Public Sub ReloadSounds()
        ' Lists every file in the sound folder without filtering by extension. Because "Vacio"
        ' comes first, the file at array position k appears at combo index k+1.
        Dim di = New DirectoryInfo(GetAppPath() & "\data Files\sound\")
        Dim rgFiles() As FileInfo
        Dim fi As FileInfo

        rgFiles = di.GetFiles("*.*")

        With frmEditor_Staff

            .cmbSoundSel.Items.Clear()
            .cmbSoundSel.Items.Add("Vacio")

            For Each fi In rgFiles
                .cmbSoundSel.Items.Add(fi.Name)
            Next
        End With
    End Sub

#End Region

#Region "Art"

    Public Sub OpenArtEditor()
        With frmEditor_Staff
            .Show()
            .TabControl1.SelectedIndex = 2
            .gpbTranslator.Visible = False
            .gpbSound.Visible = False
            .gpbWiki.Visible = False
            .gpbArt.Visible = True

            Dim i As Integer

            .cmbArtPaperdoll.Items.Clear()
            .cmbArtPaperdoll.Items.Add("Ninguno")
            ' Fills entries 1..16 with the names of the Equipment enum values 1..16, so the combo
            ' index equals the enum value and 0 means none.
            For i = 1 To 16
                .cmbArtPaperdoll.Items.Add(GetEnumName(i, GetType(Equipment)))
            Next
            .cmbArtPaperdoll.SelectedIndex = 0

            .cmbArtType.SelectedIndex = 0
            ' The sprite number is capped at the number of item graphics reported for the item
            ' texture set.
            .numArtSprite.Maximum = GraphicFiles(MyTexture.item).Max
            .Text = $"Editor de Arte - #{.numArtSprite.Value}"

        End With
    End Sub

#End Region

#Region "Wiki"

    Public Sub OpenWikiEditor()
        With frmEditor_Staff
            .Show()
            .TabControl1.SelectedIndex = 3
            .gpbTranslator.Visible = False
            .gpbSound.Visible = False
            .gpbArt.Visible = False
            .gpbWiki.Visible = True

            Dim i As Integer
            Dim x As Integer

            ' This refills the same array the sound tab uses, so after this call the sound tab's
            ' indices no longer match its combo.
            ReDim SoundNpcList(500)

            For i = 1 To 500
                ' Keeps NPCs that have a sprite, whose behaviour is not 2, and whose name contains
                ' neither "-" nor ".".
                If Not Npc(i).int(NPCINT.Sprite) <= 0 AndAlso Not Npc(i).behaviour = 2 AndAlso Not Npc(i).name.Contains("-") AndAlso Not Npc(i).name.Contains(".") Then
                    x = x + 1
                    SoundNpcList(x) = i
                End If
            Next

            .cmbWikiNpc.Items.Clear()
            .cmbWikiNpc.Items.Add("None")

            For i = 1 To x
                .cmbWikiNpc.Items.Add("#" & i & " " & Npc(SoundNpcList(i)).name)
            Next

            .cmbWikiItem.Items.Clear()
            .cmbWikiItem.Items.Add("None")

            .cmbWikiRecipe.Items.Clear()
            .cmbWikiRecipe.Items.Add("None")

            ' Items 1..2000 and recipes 1..255 share one loop. Only named entries are listed, so
            ' combo positions skip gaps, and the "#" prefix carries the real item or recipe number
            ' instead.
            For i = 1 To 2000
                If Item(i).Name <> vbNullString Then
                    .cmbWikiItem.Items.Add("#" & i & " " & Item(i).Name)
                End If

                If i <= 255 Then
                    If Crafting(i).Name <> vbNullString Then
                        .cmbWikiRecipe.Items.Add("#" & i & " " & Crafting(i).Name)
                    End If
                End If
            Next

            .cmbWikiItem.SelectedIndex = 0
            .cmbWikiNpc.SelectedIndex = 0
            .cmbWikiRecipe.SelectedIndex = 0
            .Text = "Editor de Wiki"
        End With
    End Sub

    ' Reads the number from a "#n name" combo entry.
    Private Function WikiComboNumber(entry As Object) As Integer
        Dim text As String = entry.ToString()
        Return Integer.Parse(text.Substring(1, text.IndexOf(" "c) - 1))
    End Function

#End Region

    ''' <summary>
    ''' Returns True when the trimmed, lower-case idDialogue is one of the listed editor IDs and
    ''' Type is allowed for that ID. "editor_juliet" accepts every Type. Anything else, including a
    ''' known ID with a disallowed Type, falls through, shows idDialogue in the chat text and
    ''' returns False. For example, "editor_india" with Type 3 returns False.
    ''' </summary>
    Public Function CanOpenStaffEditor(Type As Byte) As Boolean
        Select Case LCase(Trim$(idDialogue))
            Case "editor_alpha"
                If Type = 1 Or Type = 3 Then Return True
            Case "editor_bravo", "editor_charlie", "editor_delta", "editor_echo", "editor_foxtrot"
                If Type = 3 Then Return True
            Case "editor_golf"
                If Type = 4 Or Type = 3 Then Return True
            Case "editor_hotel"
                If Type = 1 Or Type = 3 Then Return True
            Case "editor_india"
                If Type = 4 Then Return True
            Case "editor_juliet"
                Return True
        End Select

        Call AddText(idDialogue, dfColor)
        Return False

    End Function

#Region "Inspect Player"

    ''' <summary>
    ''' While the staff form is visible, draws the preview for the selected tab on top of the game.
    ''' Otherwise it draws the inspection panel.
    ''' </summary>
    Public Sub DrawStaffEditor()
        Dim shouldDrawStaff As Boolean = True

        If frmEditor_Staff.Visible Then
            With frmEditor_Staff
                Select Case .TabControl1.SelectedIndex
                    Case 0

                        If StaffTranslatorPrev AndAlso StaffEditorIndex > 0 Then
                            Dim xP As Integer = getScreenPositionX(21)
                            Dim yP As Integer = getScreenPositionY(21)
                            Dim FacePortrait As Integer
                            Dim dialog As String
                            ' Draws the dialog frame at screen position 21. The text and portrait
                            ' below are placed relative to its corner.
                            RenderTexture(Tex_UI(72).graphic.texture, xP, yP, 0, 0, 556, 166, 556, 166, dfColor, GameWindow)

                            Select Case .cmbSelDialog.SelectedIndex
                                Case 0
                                    ' The introduction borrows task 1's portrait. The side flag
                                    ' picks sprite slot 1 (end) or 0 (start), and the same flag
                                    ' picks end or start text for tasks.
                                    FacePortrait = Quest(StaffEditorIndex).Task(1).Sprite(IIf(TranslatorPrevSide, 1, 0))
                                    dialog = Local_Translator(StaffEditorIndex).ODialog
                                Case Else

                                    FacePortrait = Quest(StaffEditorIndex).Task(.cmbSelDialog.SelectedIndex).Sprite(IIf(TranslatorPrevSide, 1, 0))

                                    If TranslatorPrevSide Then
                                        dialog = Local_Translator(StaffEditorIndex).EDialog(.cmbSelDialog.SelectedIndex)
                                    Else
                                        dialog = Local_Translator(StaffEditorIndex).SDialog(.cmbSelDialog.SelectedIndex)
                                    End If
                            End Select

                            ' Previews the edited translation, not the original, after tag
                            ' replacement, so staff see the text as players would.
                            DrawFonte(ReplaceTags(dialog, Nothing), dfColor, xP + 16, yP + 6,, GameWindow, 0, 2, 18, 255)

                            If FacePortrait > 0 Then
                                DrawFaceset(FacePortrait, New Vector2(xP + 395, yP - 75), GameWindow)
                            End If

                            RenderTexture(Tex_Buttons(62), xP + 12, yP + 130, 0, 0, 124, 24, 124, 24, dfColor, GameWindow)
                        End If

                    Case 1
                        If SoundPrevAnimation Then
                            Select Case .optSoundAttack.Checked
                                ' shouldDrawStaff is always True here, so this case runs when the
                                ' attack option is checked.
                                Case shouldDrawStaff
                                    ' Attack mode passes the NPC number. The other mode passes the
                                    ' sprite of layer 1 of the animation stored as the NPC's sound
                                    ' value. With "None" selected, SoundNpcList(0) gives 0.
                                    DrawMyAnimStaff(False, SoundNpcList(.cmbSoundNpc.SelectedIndex))
                                Case Else
                                    DrawMyAnimStaff(True, Animation(Npc(SoundNpcList(.cmbSoundNpc.SelectedIndex)).int(NPCINT.Sound)).layer(1).sprite)
                            End Select
                        End If

                    Case 2 'Art
                        ' With no art type chosen, the whole draw routine returns, so nothing
                        ' after this tab is drawn this frame.
                        If .cmbArtType.SelectedIndex < 0 Then Exit Sub

                        If ArtPrevSprite AndAlso .numArtSprite.Value > 0 Then
                            Dim SpriteCenter As Double = (ScreenWidth / 2D)
                            Dim SpriteTop As Integer = 300

                            'The box behind the sprite
                            RenderTexture(Tex_White, SpriteCenter - 300, SpriteTop, 0, 0, 800, 400, 800, 400, getColor.Black, GameWindow)
                            RenderTexture(Tex_UI(GUIWindow(5).pic).graphic.texture, SpriteCenter - 300, SpriteTop, 0, 0, 241, 316, 241, 316, dfColor, GameWindow)

                            ' The combo text, compared in lower case, decides the preview. "icon"
                            ' draws the item graphic three times at different spots, and
                            ' "paperdoll" draws one paperdoll graphic.
                            If .cmbArtType.Items(.cmbArtType.SelectedIndex).ToString.ToLower = "icon" Then
                                RenderTexture(Tex_Item(.numArtSprite.Value), SpriteCenter - 287, SpriteTop + 39, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                RenderTexture(Tex_Item(.numArtSprite.Value), SpriteCenter, SpriteTop, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                RenderTexture(Tex_Item(.numArtSprite.Value), SpriteCenter + 40, SpriteTop, 0, 0, 64, 64, 32, 32, dfColor, GameWindow)
                            ElseIf .cmbArtType.Items(.cmbArtType.SelectedIndex).ToString.ToLower = "paperdoll" Then
                                RenderTexture(PaperDollGFX(.numArtSprite.Value), SpriteCenter - 20, SpriteTop + 39, 0, 0, 64, 64, 64, 64, dfColor, GameWindow)
                            End If
                        End If

                    Case 3
                        If .gpbWiki.Visible Then
                            Dim SpriteCenter As Double = (ScreenWidth / 2D)
                            Dim SpriteTop As Integer = 300
                            Dim width As Integer
                            Dim height As Integer
                            Dim soundMap As Integer
                            RenderTexture(Tex_White, SpriteCenter - 300, SpriteTop, 0, 0, 800, 400, 800, 400, getColor.Black, GameWindow)

                            If .cmbWikiItem.SelectedIndex > 0 Then
                                ' The item number comes from the combo text, not its position,
                                ' because unnamed items were skipped when the list was built.
                                Dim wikiItem As Integer = WikiComboNumber(.cmbWikiItem.SelectedItem)
                                If Item(wikiItem).Pic > 0 AndAlso
                                    Not Item(wikiItem).Rarity = 2 Then
                                    RenderTexture(Tex_Item(Item(wikiItem).Pic), SpriteCenter - 50, SpriteTop, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                    DrawFonte(Item(wikiItem).Name, dfColor, SpriteCenter + 32, SpriteTop + 8, 0, GameWindow)
                                    DrawItemDescription(wikiItem, SpriteCenter - 250, SpriteTop + 8)
                                End If
                            End If

                            If .cmbWikiNpc.SelectedIndex > 0 Then
                                ' NPC combo entries are positions in the compacted list, so
                                ' SoundNpcList turns the index back into an NPC number.
                                soundMap = SoundNpcList(.cmbWikiNpc.SelectedIndex)
                                If soundMap > 0 Then
                                    If Npc(soundMap).int(NPCINT.Sprite) > 0 Then
                                        width = Tex_Npc(Npc(soundMap).int(NPCINT.Sprite)).Size.X / 13
                                        height = Tex_Npc(Npc(soundMap).int(NPCINT.Sprite)).Size.Y / 4
                                        DrawNpcWalk(Npc(soundMap).int(NPCINT.Sprite), New Vector2(SpriteCenter - 50, SpriteTop + 60))
                                        DrawFonte(Npc(soundMap).name & " - Lv." & Npc(soundMap).int(NPCINT.Level), dfColor, SpriteCenter + 60, SpriteTop + 70, requester:=GameWindow)
                                    End If
                                End If
                            End If

                            If .cmbWikiRecipe.SelectedIndex > 0 Then
                                Dim wikiRecipe As Integer = WikiComboNumber(.cmbWikiRecipe.SelectedItem)
                                If Crafting(wikiRecipe).Reward > 0 Then
                                    RenderTexture(Tex_Item(Item(Crafting(wikiRecipe).Reward).Pic), SpriteCenter - 50, SpriteTop + 130, 0, 0, 32, 32, 32, 32, dfColor, GameWindow)
                                    DrawFonte(Item(Crafting(wikiRecipe).Reward).Name, dfColor, SpriteCenter + 32, SpriteTop + 132, 0, GameWindow)

                                    ' Lists the three required ingredients and their counts at
                                    ' rows 119, 131 and 143 below SpriteTop (107 + 12x). An
                                    ' ingredient id of 0 shows "None".
                                    For x As Long = 1 To 3
                                        DrawFonte(IIf(Crafting(wikiRecipe).ItemReq(x) > 0,
                                                Item(Crafting(wikiRecipe).ItemReq(x)).Name, "None"), dfColor,
                                              SpriteCenter + 225, SpriteTop + 107 + (x * 12), 0, GameWindow)
                                        DrawFonte("x" & Crafting(wikiRecipe).ItemVal(x).ToString(), dfColor,
                                                  SpriteCenter + 185, SpriteTop + 107 + (x * 12), 0, GameWindow)
                                    Next
                                End If
                            End If


                        End If
                End Select
            End With
        Else
            DrawInspectPlayer()
        End If
    End Sub

    Public Sub DrawInspectPlayer()
        ' Draws nothing for players whose access level is 0, or when the panel is closed.
        If GetPlayerAccess(MyIndex) = 0 Then Exit Sub
        If Not ShowInspectPlayer Then Exit Sub

        Dim x, y As Integer

        ' Centres the panel. For example, a width of 1024 gives 512 - 138.5 = 373.5, and storing
        ' that in an Integer rounds it to the even value 374.
        Dim SpriteLeft As Integer = ((ScreenWidth / 2D) - (277 / 2D))
        Dim SpriteTop As Integer = ((ScreenHeight / 2D) - (310 / 2D))

        ' The upper bound of the inventory array picks the layout. 49 gives a 7-column grid with
        ' hover descriptions, and 400 gives an 8-column grid on a larger window. Both layouts draw
        ' slots 1..49.
        Select Case UBound(InspectPlayerInv)
            Case 49
                'Pintamos el menú
                RenderTexture(Tex_UI(GUIWindow(5).pic).graphic.texture, SpriteLeft, SpriteTop, 0, 0, 277, 352, 277, 352, dfColor, GameWindow)

                'Name
                DrawFonte(InspectPlayerName, dfColor, SpriteLeft + 138 - (GetFontWidth(InspectPlayerName, 4) / 2), SpriteTop + 13, , GameWindow, False, 4)

                For i = 1 To 49
                    ' Row = (i-1)\7 and column = (i-1) Mod 7, on a 36-pixel pitch. For example,
                    ' slot 8 lands on row 1, column 0, at offsets 13 and 75 from the panel corner.
                    y = SpriteTop + 39 + (36 * ((i - 1) \ 7))
                    x = SpriteLeft + 13 + (36 * ((i - 1) Mod 7))
                    DrawItemIcon(InspectPlayerInv(i).id, New Vector2(x, y))

                    If InspectPlayerInv(i).value > 0 Then
                        DrawFonte(InspectPlayerInv(i).value.ToString, dfColor, x + 1, y + 21, , GameWindow)
                    End If

                    ' The item description appears only while the cursor is over this 32x32 slot,
                    ' and it is drawn to the left of the panel.
                    If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(x, y), New Vector2(32, 32), False) Then
                        DrawItemDescription(InspectPlayerInv(i).id, SpriteLeft - 193, SpriteTop + 8, amounts:=InspectPlayerInv(i).enhancement.count, Plus:=InspectPlayerInv(i).enhancement.upgrade)
                    End If
                Next

                ' The two counters are right-aligned against x offsets 151 and 268 on the same
                ' row.
                DrawFonte(InspectPlayerSkulls(0).ToString, dfColor, SpriteLeft + rightAlign(InspectPlayerSkulls(0).ToString, 151), SpriteTop + 289, , GameWindow)
                DrawFonte(InspectPlayerSkulls(1).ToString, dfColor, SpriteLeft + rightAlign(InspectPlayerSkulls(1).ToString, 268), SpriteTop + 289, , GameWindow)

            Case 400
                'Pintamos el menú
                RenderTexture(Tex_UI(GUIWindow(23).pic).graphic.texture, SpriteLeft, SpriteTop, 0, 0, 586, 471, 586, 471, dfColor, GameWindow)

                'Name
                DrawFonte(InspectPlayerName, dfColor, SpriteLeft + 138 - (GetFontWidth(InspectPlayerName, 4) / 2), SpriteTop + 13, , GameWindow, False, 4)

                DrawFonte(InspectPlayerSkulls(0).ToString, dfColor, SpriteLeft + rightAlign(InspectPlayerSkulls(0).ToString, 250), SpriteTop + 10, , GameWindow)

                For i = 1 To 49
                    ' An 8-column grid with a 40-pixel column pitch and a 38-pixel row pitch. For
                    ' example, slot 9 lands on row 1, column 0, at offsets 23 and 97.
                    y = SpriteTop + 59 + (38 * ((i - 1) \ 8))
                    x = SpriteLeft + 23 + (40 * ((i - 1) Mod 8))
                    DrawItemIcon(InspectPlayerInv(i).id, New Vector2(x, y))

                    If InspectPlayerInv(i).value > 0 Then
                        DrawFonte(InspectPlayerInv(i).value.ToString, dfColor, x + 1, y + 21, , GameWindow)
                    End If
                Next
        End Select

    End Sub

#End Region

End Module
