' Sets up the client's content editors: it decides who may open them, binds SFML render windows to
' the editor forms' picture boxes, and copies records from the game data arrays into those forms.
' showEditor checks the caller's rights, then for each editor either binds render windows and
' calls SendRequestEditor, or sets an init flag and keeps a Clone of the current data. The Init
' routines turn the selected list row into a shared 1-based index (PuzzleIndex, EditorIndex), fill
' the controls from that record, redraw the preview and flag the record as changed. SaveLangQuest
' writes quest text into one JSON file per quest.
Option Explicit On

Imports System.IO
Imports Newtonsoft.Json
Imports ORPGClient.modTypes
Imports ORPGClient.modGeneral
Imports ORPGClient.modText
Imports ORPGClient.modConstants
Imports ORPGClient.modColor
Imports ORPGClient.modDatabase
Imports ORPGClient.modPlayer

Partial Module modGameEditors

    Public EyeDroper As Boolean

    ' The active top-level window, as user32's GetActiveWindow gives it; user32 is Windows-only.
    Public Function GetActiveWindow() As IntPtr
        ' Form.ActiveForm only sees this application's forms, so the result is IntPtr.Zero
        ' whenever another program or no form has focus.
        Return If(Form.ActiveForm Is Nothing, IntPtr.Zero, Form.ActiveForm.Handle)
    End Function

    ''' <summary>
    ''' The array bound is the largest EditorEnum value, so there is one entry for each value from 0
    ''' up to it, indexed directly by the enum.
    ''' </summary>
    Public EditorData As EditorDataRec() = New EditorDataRec(GetEnumMax(Of EditorEnum)()) {}

    Public SYNTAX_ERROR As String = " Syntax Error"

    Public Sub LoadRenderWindow(ByRef _RenderWindow As SFML.Graphics.RenderWindow, _Picture As System.Windows.Forms.PictureBox)
        ' ByRef lets the caller's variable receive the new window; a window that already exists is
        ' kept, so reopening an editor reuses its render target.
        If Not IsNothing(_RenderWindow) Then Return
        _RenderWindow = New SFML.Graphics.RenderWindow(_Picture.Handle)
    End Sub

    Public Sub ClearChangedEditor(Index As EditorEnum, MaxValue As Integer)
        ' ReDim without Preserve drops the old flags and leaves MaxValue + 1 entries, all False.
        ReDim EditorData(Index).Changed(MaxValue)
    End Sub

    ''' <summary>
    ''' The constant is an upper bound, so there are 81 entries, 0 to 80.
    ''' </summary>
    Public RandomItem(MAX_RANDOM_ITEM) As RandomItemRec

    Public Const MAX_RANDOM_ITEM As Byte = 80
    Public Const MAX_RANDOM_ITEM_LIST As Byte = 10

    Public Sub SaveLangQuest()
        Dim path As String, i As Integer, x As Integer
        ' Quests 1 to 39 are exported; entry 0 stays empty.
        Dim MaxQuest As Byte = 39
        ReDim LangQuest(MaxQuest)

        For i = 1 To MaxQuest
            ' Each quest gets Dialogue entries 0 to 39, but the loop below only fills entries 1 to
            ' 10.
            ReDim LangQuest(i).Dialogue(MaxQuest)
        Next

        For i = 1 To MaxQuest

            ' Only element 0 of Story, StartQuote and EndQuote is copied, for tasks 1 to 10.
            For x = 1 To 10
                LangQuest(i).QuestHelp = Quest(i).Story(0)
                LangQuest(i).Dialogue(x).StartText = Quest(i).Task(x).StartQuote(0)
                LangQuest(i).Dialogue(x).EndText = Quest(i).Task(x).EndQuote(0)
            Next

            ' InStr gives a non-zero position when the text is found, and that counts as True;
            ' such quests are copied in memory but get no file. The match is case-sensitive.
            If InStr(Quest(i).Name, "Inactivo") Then Continue For

            ' For quest 7 the path is the startup folder followed by \data files\convlang\7.json.
            path = Application.StartupPath & "\data files\convlang\" & i & ".json"

            If Not FileExist(path) Then
                ' Dispose closes the handle that File.Create opens, so WriteAllText can open the
                ' same file afterwards.
                File.Create(path).Dispose()
            End If

            ' The whole file is overwritten with indented JSON of the quest's record.
            File.WriteAllText(path, JsonConvert.SerializeObject(LangQuest(i), Formatting.Indented))

        Next
    End Sub

    Private LangQuest() As LangQuestRec

    Public Function GetAppPath() As String
        Return Application.StartupPath
    End Function

    Public Function GetMapPath(ByVal Num As Integer) As String
        ' For Num = 12 this gives the startup folder followed by \data files\maps\map12.map.
        Return $"{GetAppPath()}\data files\maps\map{Num}.map"
    End Function


    '/////////////////
    '// Load Editor //
    '/////////////////
    Public Sub showEditor(ByVal editorIndex As UShort)
        Dim vbDarkStoryPFX = $"{GetAppPath()}\vbdarkstory.pfx"
        ' In the menu state only accounts with access 4 or higher may continue; in any other state
        ' the connection must be to localhost and the pfx file must exist next to the executable.
        If MenuGUIs = RenderState.Menu Then
            If GetPlayerAccess(MyIndex) < 4 Then
                AddText("You need to be a high enough staff member to do this!", dfColor, Nothing, False, 0)
                Exit Sub
            End If
        Else
            If Not (Connection.IP = "localhost" And FileExist(vbDarkStoryPFX)) Then
                Exit Sub
            End If
        End If

        ' Editors with server-held data bind their render windows first and then call
        ' SendRequestEditor; ui and frame keep a Clone taken at open time, and font, worldmap and
        ' mapanimation only raise their flags.
        Select Case editorIndex
            Case EditorEnum.animation
                LoadRenderWindow(EditorAnimation_Anim1, frmAnimation.picSprite0)
                LoadRenderWindow(EditorAnimation_Anim2, frmAnimation.picSprite1)
                SendRequestEditor(EditorEnum.animation)
            Case EditorEnum.ui
                LoadRenderWindow(EditorGUI_GUI, frmEditor_UI.picButtons)
                InitGUIEditor = True
                CacheGUIWindow = GUIWindow.Clone
                CacheButtons = Buttons.Clone
            Case EditorEnum.map
                LoadRenderWindow(EditorMap_Screen, frmMap.picMapScreen)
                LoadRenderWindow(EditorMap_Atributes, frmMap.picAtributes)
                SendRequestEditor(EditorEnum.map)
            Case EditorEnum.font
                InitFontEditor = True
            Case EditorEnum.worldmap
                initWorldEditor = True
            Case EditorEnum.item
                LoadRenderWindow(Editor_ItemSprite, frmItem.picItem)
                LoadRenderWindow(EditorItem_Paperdoll, frmItem.picPaperdoll)
                SendRequestEditor(EditorEnum.item)
            Case EditorEnum.puzzle
                LoadRenderWindow(EditorPuzzle_Box, frmEditor_Puzzles.picBox)
                SendRequestEditor(EditorEnum.puzzle)
            Case EditorEnum.npc
                LoadRenderWindow(EditorNPC_Sprite, frmNpc.picSprite)
                LoadRenderWindow(EditorNPC_Item, frmNpc.picNPCDrop)
                LoadRenderWindow(EditorNPC_DeathAnimation, frmNpc.picDeathAnimation)
                SendRequestEditor(EditorEnum.npc)
            Case EditorEnum.resource
                LoadRenderWindow(EditorResource_Resource, frmResource.picNormalpic)
                LoadRenderWindow(EditorResource_ExResource, frmResource.picExhaustedPic)
                SendRequestEditor(EditorEnum.resource)
            Case EditorEnum.skill
                LoadRenderWindow(EditorSpell_Icon, frmSpell.picSprite)
                SendRequestEditor(EditorEnum.skill)
            Case EditorEnum.quest
                LoadRenderWindow(EditorQuest_Box, frmQuest.picBox)
                SendRequestEditor(EditorEnum.quest)
            Case EditorEnum.projectile
                LoadRenderWindow(EditorProjectil_Projectil, frmProjectile.picProjectil)
                SendRequestEditor(EditorEnum.projectile)
            Case EditorEnum.frame
                LoadRenderWindow(EditorFrames_Frames, frmFrames.picFrames)
                InitFramesEditor = True
                CacheFrames = Frames.Clone
            Case EditorEnum.condition
                LoadRenderWindow(Editor_ConditionIcon, frmEditor_Condition.picTexture)
                SendRequestEditor(EditorEnum.condition)
            Case EditorEnum.npcdialogue
                LoadRenderWindow(EditorQuestTalk_Face, frmEditor_QuestTalk.picFace)
                initQuestTalkEditor = True
            Case EditorEnum.mapanimation
                initMapAnimationEditor = True
            Case EditorEnum.lighting
                LoadRenderWindow(EditorLight_Box, frmEditor_Lights.picBox)
                ' Lighting shows its form straight away and sends no request.
                frmEditor_Lights.Show()
        End Select
    End Sub

    Public Sub PuzzleEditorInit()
        With frmEditor_Puzzles

            ' Nothing is read, drawn or flagged while the form is hidden.
            If Not .Visible Then Exit Sub

            ' List rows start at 0 and records start at 1, so selecting row 0 loads Puzzle(1).
            PuzzleIndex = .lstIndex.SelectedIndex + 1
            .txtName.Text = Puzzle(PuzzleIndex).Name
            .cmbMap.SelectedIndex = Puzzle(PuzzleIndex).Map
            .numSwitchImage.Value = Puzzle(PuzzleIndex).SwitchImage
            .numSwitchPosX.Value = Puzzle(PuzzleIndex).SwitchPos.x
            .numSwitchPosY.Value = Puzzle(PuzzleIndex).SwitchPos.y
            .numPointX.Value = Puzzle(PuzzleIndex).Point.x
            .numPointY.Value = Puzzle(PuzzleIndex).Point.y
            .numSizeX.Value = Puzzle(PuzzleIndex).Size.x
            .numSizeY.Value = Puzzle(PuzzleIndex).Size.y

            DrawEditor_PuzzleBox()
            ' PuzzleCubeEditorInit reads PuzzleIndex, so it has to run after the index is set
            ' above.
            PuzzleCubeEditorInit()

        End With
        ' This flag is set every time a visible puzzle is loaded, whether or not anything was
        ' edited.
        Puzzle_Changed(PuzzleIndex) = True
    End Sub

    Public Sub PuzzleCubeEditorInit()
        With frmEditor_Puzzles
            ' Row 0 of each position combo means no cell is chosen; cube coordinates start at 1.
            Dim num As Vector2 = New Vector2(.cmbPosX.SelectedIndex, .cmbPosY.SelectedIndex)
            ' If either coordinate is 0, for example X = 0 and Y = 3, no cube is read and the cube
            ' controls are reset.
            If num.x > 0 And num.y > 0 Then
                .numCubeImage.Value = Puzzle(PuzzleIndex).Cube(num.x, num.y).Image
                .chkCubeBlock.Checked = Puzzle(PuzzleIndex).Cube(num.x, num.y).Block
                .chkCubeMove.Checked = Puzzle(PuzzleIndex).Cube(num.x, num.y).Move
                .chkCubeKey.Checked = Puzzle(PuzzleIndex).Cube(num.x, num.y).Key
                .cmbSwitch.SelectedIndex = Puzzle(PuzzleIndex).Cube(num.x, num.y).Switch

            Else
                .numCubeImage.Value = 0
                .chkCubeBlock.Checked = False
                .chkCubeMove.Checked = False
                .cmbSwitch.SelectedIndex = 0
                .chkCubeKey.Checked = False
            End If
        End With
    End Sub

    Public Sub AnimationEditorInit()
        Dim di As New IO.DirectoryInfo(Application.StartupPath & "\data files\sound\")
        ' Every file in the sound folder is listed, whatever its extension. GetFiles throws if the
        ' folder does not exist.
        Dim fi As IO.FileInfo() = di.GetFiles("*.*")
        Dim dra As IO.FileInfo

        If Not frmAnimation.Visible Then Exit Sub

        ' Row 0 maps to Animation(1).
        EditorIndex = frmAnimation.lstIndex.SelectedIndex + 1

        With Animation(EditorIndex)
            frmAnimation.txtName.Text = Trim$(.Name)
            ' sounds
            frmAnimation.lstSound.Items.Clear()
            ' "None" takes row 0, so the sound files start at row 1.
            frmAnimation.lstSound.Items.Add("None")

            For Each dra In fi
                frmAnimation.lstSound.Items.Add(dra.Name)
            Next

            frmAnimation.txtSound.Text = .Sound
            ' sprite
            frmAnimation.scrlSprite0.Value = .layer(Layers.layer1).sprite
            ' sprite info
            frmAnimation.scrlFrameCount0.Value = .layer(Layers.layer1).frames
            frmAnimation.scrlLoopCount0.Value = .layer(Layers.layer1).repeat
            frmAnimation.scrlLoopTime0.Value = .layer(Layers.layer1).duration
            frmAnimation.scrlXOffSet0.Value = .layer(Layers.layer1).offset.x
            frmAnimation.scrlYOffSet0.Value = .layer(Layers.layer1).offset.y
            frmAnimation.txtColorL1.Text = .layer(Layers.layer1).color
            ' sprite
            frmAnimation.scrlSprite1.Value = .layer(Layers.layer2).sprite
            ' sprite info
            frmAnimation.scrlFrameCount1.Value = .layer(Layers.layer2).frames
            frmAnimation.scrlLoopCount1.Value = .layer(Layers.layer2).repeat
            frmAnimation.scrlLoopTime1.Value = .layer(Layers.layer2).duration
            frmAnimation.scrlXOffSet1.Value = .layer(Layers.layer2).offset.x
            frmAnimation.scrlYOffSet1.Value = .layer(Layers.layer2).offset.y
            frmAnimation.txtColorL2.Text = .layer(Layers.layer2).color
            ' load sounds
            frmAnimation.numSound.Value = .SoundValue
        End With

        EditorIndex = frmAnimation.lstIndex.SelectedIndex + 1
        EditorAnim_DrawAnim()

        ' The record is flagged as changed as soon as it is loaded.
        Animation_Changed(EditorIndex) = True
    End Sub

    Public Sub ItemEditorPreInit()
        With frmItem

            ' Editor is set to item before any list is filled.
            Editor = EditorEnum.item

            .scrlPic.Maximum = GraphicFiles(MyTexture.item).Max

            .cmbAnimatedPaperdoll.Items.Clear()
            ' Row i holds enum value i, so the selected index can be used directly as the
            ' PaperdollAnimation value.
            For i As Integer = 0 To GetEnumMax(Of PaperdollAnimation)()
                .cmbAnimatedPaperdoll.Items.Add(GetEnumName(i, GetType(PaperdollAnimation)).ToUpper())
            Next
            .cmbMaterial.Items.Clear()
            For i As Integer = 0 To 6
                .cmbMaterial.Items.Add(GetEnumName(i, GetType(ItemMaterial)).ToUpper())
            Next
            .cmbRarity.Items.Clear()
            For i As Integer = 0 To 10
                .cmbRarity.Items.Add(GetEnumName(i, GetType(ItemRarity)))
            Next
            .cmbRecipe.Items.Clear()
            ' "Ninguno" takes row 0, so row n is recipe n; for example row 3 reads "3: " followed
            ' by Crafting(3).Name.
            .cmbRecipe.Items.Add("Ninguno")
            For i As Integer = 1 To 255
                .cmbRecipe.Items.Add(i & ": " & Crafting(i).Name)
            Next
            .cmbBuffs.Items.Clear()
            .cmbBuffs.Items.Add("Ninguno")
            For i As Integer = 1 To 36
                .cmbBuffs.Items.Add([Enum].GetName(GetType(BuffType), i))
            Next
            .cmbTool.Items.Clear()
            For i As Integer = 0 To GetEnumMax(Of Tool)
                .cmbTool.Items.Add([Enum].GetName(GetType(Tool), i))
            Next
            .cmbAchievements.Items.Clear()
            .cmbAchievements.Items.Add("Ninguno")
            For i As Integer = 1 To 255
                .cmbAchievements.Items.Add(i & ": " & Awards(i).Name)
            Next
            .cmbElement.Items.Clear()
            ' This list has no placeholder row, so row 0 is element 1.
            For i As Integer = 1 To 4
                .cmbElement.Items.Add($"{i}: {GetEnumName(i, GetType(Elements))}")
            Next
            .cmbNpc.Items.Clear()
            .cmbNpc.Items.Add("Ninguno")
            ' NPCs 1 to 500 are listed after "Ninguno", again matching row n to NPC n.
            For i As Integer = 1 To 500
                .cmbNpc.Items.Add(i & ": " & Npc(i).name)
            Next
            .cmbScript.Items.Clear()
            For i As Integer = 0 To GetEnumMax(Of MyItemScript)
                .cmbScript.Items.Add([Enum].GetName(GetType(MyItemScript), i))
            Next

            ' set max scroll
            .scrlPaperdoll.Maximum = GraphicFiles(MyTexture.Paperdoll).Max
            .Show()
            ' The form is shown and every list is filled before ItemEditorInit(0) runs, so the
            ' record it loads can be matched to rows that already exist.
            ItemEditorInit(0)

        End With
    End Sub

End Module
