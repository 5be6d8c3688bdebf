Imports System.IO
Imports Xunit
Imports ORPGClient

''' <summary>
''' The local editors save under the client's start-up folder, which under the test host is the
''' host's own folder. The data folders they write are made there (the interface layout copied
''' from the shipped data) and removed again. The client keeps its data in module state, so these
''' tests run on their own.
''' </summary>
<CollectionDefinition("Local editors", DisableParallelization:=True)>
Public Class LocalEditorsCollection
    Implements ICollectionFixture(Of LocalEditorFolders)
End Class

Public Class LocalEditorFolders
    Implements IDisposable

    Private ReadOnly made As New List(Of String)

    Public Sub New()
        Dim root As String = GetAppPath()
        For Each top In {"data files", "logs"}
            If Not Directory.Exists(Path.Combine(root, top)) Then made.Add(Path.Combine(root, top))
        Next
        For Each folder In {"frames", "interface", "animations", "fonts", "world", "language/espanol", "language/english", "language/portuguese"}
            Directory.CreateDirectory(Path.Combine(root, "data files", "data", folder))
        Next
        Directory.CreateDirectory(Path.Combine(root, "logs"))
        For Each cfg In {"interface/gui.cfg", "interface/button.cfg", "interface/content.cfg", "interface/minigame.cfg", "language/help.cfg"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "data", cfg), Path.Combine(root, "data files", "data", cfg), True)
        Next
        InitRedim()
        ClearMapAnimations()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each folder In made
            Directory.Delete(folder, True)
        Next
    End Sub
End Class

<Collection("Local editors")>
Public Class LocalEditorTests

    Private Shared Function DataFile(name As String) As String
        Return Path.Combine(GetAppPath(), "data files", "data", name)
    End Function

    <Fact>
    Public Sub FrameEditorSaveIsReadBackByTheFrameLoader()
        Frames(1).Name = "Torch"
        Frames_Changed(1) = True
        SaveEditorData(EDITOR_FRAMES, True)
        ClearFrame(1)
        LoadFrames()
        Assert.Equal("Torch", Frames(1).Name)
    End Sub

    <Fact>
    Public Sub GuiEditorSaveKeepsTheChosenWindowAndTheRestOfTheLayout()
        File_LoadUI()
        File_LoadButton()
        ' What showEditor caches and GUIEditorInit flags for the shown window.
        CacheGUIWindow = DirectCast(GUIWindow.Clone(), GUIWindowRec())
        CacheButtons = DirectCast(Buttons.Clone(), ButtonRec())
        GUIWindow(1).Name = "Hotbar"
        GUI_Changed(1) = True
        SaveEditorData(EDITOR_GUI, True)
        GUIWindow = Nothing
        File_LoadUI()
        Assert.Equal("Hotbar", GUIWindow(1).Name)
        Assert.Equal("Login", GUIWindow(45).Name)
    End Sub

    <Fact>
    Public Sub QuestTalkEditorSaveIsReadBackByTheQuestTalkLoader()
        QuestTalk(1).Name = "Guard"
        QuestTalk(1).Lang(1).Message(1) = "Hello traveller"
        SaveEditorData(EDITOR_QUESTTALK, True)
        QuestTalk(1).Lang(1).Message(1) = ""
        LoadFileQuestTalk()
        Assert.Equal("Hello traveller", QuestTalk(1).Lang(1).Message(1))
        Assert.Equal("Guard", QuestTalk(1).Name)
    End Sub

    ''' <summary>
    ''' The quest bubbles editor's Serializar writes each line's face and text as JSON into the folder the build makes;
    ''' Read JSON pastes them back over a changed line, and with no file leaves the dialogue as it is.
    ''' </summary>
    <Fact>
    Public Sub QuestBubblesJsonIsWrittenAndReadBack()
        Dim folder As String = Path.Combine(GetAppPath(), "editor", "translator", "bubble")
        Directory.CreateDirectory(folder)
        QuestTalk(0).Lang(1).Message(1) = "Hello traveller" : QuestTalk(0).Lang(1).Sprite(1) = 3
        Using editor As New frmEditor_QuestTalk                  ' a new editor stands on line 1 of dialogue 0
            editor.Show()
            editor.btnSaveJSON.PerformClick()
            editor.txtESTalkText.Text = "Changed"
            editor.numTalkSprite.Value = 5
            editor.btnReadJSON.PerformClick()
            Assert.Equal("Hello traveller", editor.txtESTalkText.Text)
            Assert.Equal(3, QuestTalk(0).Lang(1).Sprite(1))
            File.Delete(Path.Combine(folder, "bubble0.json"))
            editor.btnReadJSON.PerformClick()
        End Using
        Assert.Equal("Hello traveller", QuestTalk(0).Lang(1).Message(1))
        Directory.Delete(Path.Combine(GetAppPath(), "editor"), True)
    End Sub

    ''' <summary>
    ''' The item, NPC, quest and map moral editors, opened by staff as the server's editor answer opens them: Delete
    ''' blanks the chosen record (item 5, not the next one) and marks it for Save.
    ''' </summary>
    <Fact>
    Public Sub EditorsDeleteBlanksTheChosenRecord()
        ClearItem(5) : ClearItem(6) : ClearNpcs() : ClearQuest(2) : ClearMoral(2)
        LoadHelp()                                    ' the quest editor lists the help topics
        InitMessages()
        ReDim AdminInfo.PartyQuest(10) : ReDim AdminInfo.Elements(0) : ReDim AdminInfo.Level(MAX_LEVELS + 1)  ' as the staff login's admin info leaves them
        Item(5).Name = "Sword" : Item(6).Name = "Shield" : Npc(3).Name = "Wolf" : Quest(2).Name = "Hunt" : Moral(2).Name = "Town"
        Dim known = Classes
        Classes = New ClassRec(6) {}                  ' named, as the join sends them; the item editor lists them
        For c = 1 To 6
            Classes(c).Name = "Knight"
        Next
        EditorIndex = 5 : DoTheResChange = False : UpdateScreen = False   ' the tick below only opens the editors, resizing no picture
        For Each shown In {EditorEnum.item, EditorEnum.npc, EditorEnum.quest, EditorEnum.mapmoral}
            AsStaff(Sub() showEditor(shown))
            Receive(ServerPackets.SEditor, CUShort(shown))
            UpdateUI(0)
        Next
        With Global.ORPGClient.My.MyProject.Forms
            ItemEditorInit(5)                         ' what a click on item 5 in the tree does
            .frmItem.btnDelete.PerformClick()
            .frmNpc.lstIndex.SelectedIndex = 2
            NpcEditorInit()
            .frmNpc.btnDelete.PerformClick()
            .frmQuest.lstIndex.SelectedIndex = 1
            QuestEditorInit()
            .frmQuest.cmdDelete.PerformClick()
            .frmMap_Moral.lstIndex.SelectedIndex = 1
            MoralEditorInit()
            .frmMap_Moral.btnDelete.PerformClick()
        End With
        Assert.Equal({"", "Shield", "", "", ""}, {Item(5).Name, Item(6).Name, Npc(3).Name, Quest(2).Name, Trim(Moral(2).Name)})
        Assert.True(Item_Changed(5) And NPC_Changed(3) And Quest_Changed(2) And Moral_Changed(2))
        For Each shown In {EDITOR_ITEM, EDITOR_NPC, EDITOR_QUEST, EDITOR_MORAL}
            SaveEditorData(shown, False)
        Next
        Classes = known
    End Sub

    <Fact>
    Public Sub LanguageEditorSaveIsReadBackByTheLanguageLoader()
        Language(MyLanguage.EN).Text(5).Message = "Equip"
        SaveEditorData(EDITOR_LANGUAGE, True)
        Language(MyLanguage.EN).Text(5).Message = ""
        Load_FileLanguage()
        Assert.Equal("Equip", Language(MyLanguage.EN).Text(5).Message)
    End Sub

    <Fact>
    Public Sub MapAnimationEditorSavesTheSlotItShowsOnOpening()
        Dim editor = Global.ORPGClient.My.MyProject.Forms.frmEditor_MapAnimation
        editor.cmbWorld.Items.Add("None")
        editor.Show()
        editor.scrlSprite.Value = 3
        editor.cmdSave.PerformClick()
        ClearMapAnimation(1)
        LoadMapAnimation()
        Assert.Equal(3, MapAnimation(1).Anim(1).Sprite)
    End Sub

    <Fact>
    Public Sub FontEditorSavesTheNameTypedForTheFirstFont()
        Dim editor = Global.ORPGClient.My.MyProject.Forms.frmEditor_Font
        editor.cmbFont.Items.Add("a")
        NameTheFirstEntryAndSave(editor, editor.lstIndex, editor.txtName, editor.btnSave, "Pixel")
        FontData(1).Name = ""
        LoadFileFont()
        Assert.Equal("Pixel", FontData(1).Name)
    End Sub

    <Fact>
    Public Sub WorldEditorSavesTheNameTypedForTheFirstWorld()
        Dim editor = Global.ORPGClient.My.MyProject.Forms.frmEditor_World
        editor.cmbMap.Items.Add("None")
        NameTheFirstEntryAndSave(editor, editor.lstIndex, editor.txtName, editor.btnSave, "Aurora")
        World(1).Name = ""
        Load_World()
        Assert.Equal("Aurora", World(1).Name)

        World(3).Name = "Cave"
        Save_World()
        File.Delete(DataFile("world/2.DSO"))
        World(3).Name = ""
        Load_World()
        Assert.Equal("Cave", World(3).Name)                 ' a missing world file leaves the later ones as they were
        Assert.True(File.Exists(DataFile("world/2.DSO")))   ' and is written again
    End Sub

    <Fact>
    Public Sub LightEditorSavesTheNameTypedForTheFirstLight()
        ReDim Tex_UI(233)
        Dim gui As String = Path.Combine(GetAppPath(), "data files", "graphics", "GUI")
        Directory.CreateDirectory(gui)                       ' its preview draws UI sprite 156, loaded at the start
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data files", "graphics", "GUI", "24.DSO"), Path.Combine(gui, "156.DSO"), True)
        loadUITexture(156)
        AsStaff(Sub() showEditor(EditorEnum.lighting))
        With Global.ORPGClient.My.MyProject.Forms.frmEditor_Lights
            .txtName.Text = "Lamp"
            .btnSave.PerformClick()
            .Close()
        End With
        Light(1).Name = ""
        LoadLight()
        Assert.Equal("Lamp", Light(1).Name)
    End Sub

    <Fact>
    Public Sub ContentGuideEditorSavesTheShippedGuidesWithTheCategoryTyped()
        File_ContentGuide(False)                             ' the shipped content.cfg, as at the start
        AsStaff(Sub() OpenEditor(EditorEnum.contentguide))
        With Global.ORPGClient.My.MyProject.Forms.frmEditor_ContentGuide
            .txtCategory.Text = "Caves"
            .btnSave.PerformClick()
            .Close()
        End With
        ContentGuide(0).Category(0).Name = ""
        File_ContentGuide(False)
        Assert.Equal("Caves", ContentGuide(0).Category(0).Name)
        Assert.Equal("Hunting", ContentGuide(1).Name)
    End Sub

    <Fact>
    Public Sub HelpEditorSavesWhatItsFormEdits()
        LoadHelp()                                           ' the shipped help.cfg, as at the start
        Dim editor = Global.ORPGClient.My.MyProject.Forms.frmEditor_Help
        editor.Show()
        editor.txtName.Text = "Movimiento"
        editor.btnSave.PerformClick()
        editor.Close()
        Help = New HelpRec(MaxHelpItems) {}
        LoadHelp()
        Assert.Equal("Movimiento", Help(0).Name(0))
    End Sub

    <Fact>
    Public Sub MinigameEditorSavesTheShippedListWithTheSubcategoryChosen()
        File_ContentGuide(False)                             ' the editor lists the guides by name
        Call New Minigame().load()                           ' the shipped minigame.cfg, as at the start
        AsStaff(Sub() OpenEditor(EditorEnum.minigame))
        With Global.ORPGClient.My.MyProject.Forms.frmEditor_Minigame
            .cmbSubCategory.SelectedIndex = 3
            .btnSave.PerformClick()
            .Close()
        End With
        MinigameList(0).slot(0).subcategory = 0
        Call New Minigame().load()
        Assert.Equal(3, MinigameList(0).slot(0).subcategory)
        Assert.Equal(2, MinigameList(1).slot(2).subcategory)
    End Sub

    ' The editor shown with its first entry listed and chosen, as it opens; a name typed, then Save.
    Private Shared Sub NameTheFirstEntryAndSave(editor As Windows.Forms.Form, list As Windows.Forms.ListBox, name As Windows.Forms.TextBox, save As Windows.Forms.Button, typed As String)
        list.Items.Add("#1")
        editor.Show()
        list.SelectedIndex = 0
        name.Text = typed
        save.PerformClick()
        editor.Close()
    End Sub

    ' A staff character on the login menu, where the editors open.
    Private Shared Sub AsStaff(open As Action)
        Dim kept = (MenuGUIs, Player(MyIndex).access)
        MenuGUIs = RenderState.Menu : Player(MyIndex).access = 4
        open()
        MenuGUIs = kept.Item1 : Player(MyIndex).access = kept.Item2
    End Sub
End Class
