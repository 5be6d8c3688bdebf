' Edits the client's condition scripts held in the shared Condition array, always working on the
' record at EditorIndex. Most control handlers write their value straight into a field of
' Condition(EditorIndex) as soon as it changes. The lines list shows one item per script line, and
' each item's Name holds that line's 1-based number as text. Context menus on that list edit, add,
' copy and paste, delete, move or breakpoint a line. Editing a line runs in a chain: cmbVoid picks
' the category and fills cmbAction, cmbAction sets the three variable types and the hint, and
' cmbVarType1 fills a value picker whose choice lands in txtVarValue1.
Imports ORPGClient.modGlobals
Imports ORPGClient.modEnumerations
Imports ORPGClient.modClientTCP
Imports ORPGClient.modTypes
Imports ORPGClient.modGameEditors
Imports ORPGClient.modQuests
Imports ORPGClient.modFiles

Public Class frmEditor_Condition
    ''' <summary>
    ''' 1-based slot in ConditionVars picked in lstVariables; 0 means nothing is picked, and
    ''' tsmChange and btnSaveVariables then refuse to act.
    ''' </summary>
    Dim VarIndex As Integer
    ''' <summary>
    ''' EditorIndex 0 means no condition is loaded, so there is no record to rename.
    ''' </summary>
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If EditorIndex = 0 Then
            Exit Sub
        End If

        Dim SelectedIndex As Long

        ' The entry is removed and reinserted below, which can drop the list's selection, so it is
        ' saved here and put back afterwards.
        SelectedIndex = lstIndex.SelectedIndex

        Condition(EditorIndex).Name = Trim$(txtName.Text)

        ' List items are 0-based and condition indexes are 1-based, so condition 3 sits at item 2
        ' and is rebuilt as "3: " plus the trimmed name.
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Condition(EditorIndex).Name)

        ' Putting the selection back does not reload the editor, because lstIndex only reacts to
        ' Click, not to SelectedIndexChanged.
        lstIndex.SelectedIndex = SelectedIndex

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        ' Differs from cmdSave only in its second argument to SaveEditorData.
        SaveEditorData(EDITOR_CONDITION, False, False)
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        SaveEditorData(EDITOR_CONDITION, True, False)

    End Sub

    Private Sub lstVariables_Click(sender As Object, e As EventArgs) Handles lstVariables.Click
        ' Turns the 0-based list position into the 1-based ConditionVars slot: the first entry
        ' gives 1, and no selection (-1) gives 0, which the menu actions treat as none.
        VarIndex = lstVariables.SelectedIndex + 1
        cmsVariables.Show(New Point(Control.MousePosition.X, Control.MousePosition.Y))
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ' Loads the clicked condition, then locks the line-editing controls so they stay disabled
        ' until a line is opened through Edit.
        ConditionEditorInit()
        EnableEvent(False)
    End Sub

    Private Sub cmbVoid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbVoid.SelectedIndexChanged
        Dim myEnabled As Boolean
        With cmbAction.Items
            ' The order of the items added in each case must match the Condition_Action
            ' values. cmbAction_SelectedIndexChanged and cmbVarType1_SelectedIndexChanged compare
            ' cmbAction.SelectedIndex against those values.
            Select Case cmbVoid.SelectedIndex
                ' The None category offers only a placeholder and disables every line-editing
                ' control below.
                Case ActionType.None
                    .Clear()
                    .Add("NONE")
                    myEnabled = False
                Case ActionType.Condition
                    .Clear()
                    .Add("GetPlayerEquipment")
                    .Add("GetPlayerClass")
                    .Add("GetPlayerItem")
                    .Add("GetPlayerItemValue")
                    .Add("GetPlayerLevel")
                    .Add("GetVariable")
                    .Add("GetPlayerQuest")
                    .Add("GetTravelInfo")
                    .Add("GetPlayerMap")
                    .Add("GetRandomNumber")
                    .Add("GetPlayerRecipe")
                    .Add("GetPlayerRace")
                    .Add("GetDay")
                    .Add("GetPlayerPosition")
                    .Add("GetPlayerGender")
                    .Add("GetPlayerQuestTask")
                    .Add("GetPuzzleStatus")
                    .Add("GetPlayerPartyLeader")
                    .Add("CanNextPartyQuestStage")
                    .Add("GetPartyQuestRandom")
                    .Add("GetPartyQuestTrack")
                    .Add("GetPlayerGhost") 'Preguntar si el jugador es un Fantasma
                    .Add("GetMapNpcAlive") 'Preguntar si el NPC del mapa esta vivo o muerto
                    .Add("GetScriptBoolean") 'Verificar los Booleanos de ScriptBound
                    .Add("GetServerVariable") 'Verificar las variables de TodServidor
                    .Add("GetPlayerLanguage")
                    .Add("GetPlayerCard") 'Obtener Carta del Jugador
                    .Add("GetPlayerTemp")
                    .Add("GetMapPlayers") 'Obtener la cantidad de Jugadores en el mapa
                    .Add("IsFreeSlot")
                    .Add("KeyRequirement") 'Verifica si el Jugador meets requirements
                    myEnabled = True
                Case ActionType.Action
                    .Clear()
                    .Add("Msg")
                    .Add("Stats")
                    .Add("Items")
                    .Add("Learn/Forget Skills")
                    .Add("Shop")
                    .Add("Sound")
                    .Add("Player Timer")
                    .Add("Set Variable")
                    .Add("PlayerWarp")
                    .Add("Add/Del Quest")
                    .Add("Set Condition Sprite")
                    .Add("Show Bubble")
                    .Add("Learn/Forget Recipe")
                    .Add("Show Animation")
                    .Add("Puzzle Reset")
                    .Add("Spawn Mob")
                    .Add("Slide")
                    .Add("Join PQ")
                    .Add("Party Warp")
                    .Add("NextStage PQ")
                    .Add("Leader Warp")
                    .Add("Show Tutorial")
                    .Add("Add/Del Element")
                    .Add("Exchange")
                    .Add("Dialogue")
                    .Add("Global Variable")
                    .Add("Open/Close Bank")
                    .Add("CheckQuest")
                    .Add("Open Background") 'Modifica la Imagen del Fondo
                    .Add("Open UI")
                    .Add("Festival Timer") 'Modificar el timer de Festival
                    .Add("Add/Del Card") 'Agregar/Quitar Carta
                    .Add("Master Skill") 'Masterizar Skill
                    .Add("GiveRandomItem") 'Dar objeto random
                    .Add("SetPlayer")
                    .Add("GivePin")
                    .Add("Add/Del Achievement") 'Add remove achiement
                    .Add("Start Timer") 'Start timer 
                    .Add("End Timer")
                    .Add("SetPlayerTemp")
                    myEnabled = True
                Case ActionType.Choice
                    .Clear()
                    ' A choice line offers six numbered entries, 0 through 5.
                    For i As Integer = 0 To 5
                        .Add(i)
                    Next
                    myEnabled = True
                ' Repeat and Continue take no function, so a single "None" entry is offered but
                ' the editor stays enabled.
                Case ActionType.Repeat
                    myEnabled = True
                    .Clear()
                    .Add("None")
                Case ActionType.Continue
                    myEnabled = True
                    .Clear()
                    .Add("None")
                Case ActionType.Tag
                    myEnabled = True
                    .Clear()
                    .Add("Commentary")
                    .Add("Section")
            End Select
        End With

        'Boton
        btnSaveAction.Enabled = myEnabled

        'Combos
        cmbAction.Enabled = myEnabled
        cmbModifier.Enabled = myEnabled

        'TextBoxes
        numNextLine.Enabled = myEnabled
        txtVarValue1.Enabled = myEnabled
        txtVarValue2.Enabled = myEnabled
        txtVarValue3.Enabled = myEnabled
        cmbVarType1.Enabled = myEnabled
        cmbVarType2.Enabled = myEnabled
        cmbVarType3.Enabled = myEnabled

        ' cmbVoid itself is not toggled here, so the user can always switch the category again.
        chkActions.Enabled = myEnabled

        ' Clear leaves SelectedIndex at -1 in each matched case, so choosing entry 0 always raises
        ' cmbAction_SelectedIndexChanged and resets the variable types and hint for the new list.
        cmbAction.SelectedIndex = 0

    End Sub

    Private Sub btnSaveAction_Click(sender As Object, e As EventArgs) Handles btnSaveAction.Click
        SaveSelectLine()
    End Sub

    Private Sub btnCancelAction_Click(sender As Object, e As EventArgs) Handles btnCancelAction.Click
        ' Copies between the edited line and CacheLine through CloneLine, then empties the cache,
        ' refreshes the editor and locks it. ConditionSelectedLine is cleared only after those
        ' calls have run.
        CloneLine(Condition(EditorIndex).Line(ConditionSelectedLine), CacheLine)
        CacheLine = Nothing
        UpdateSelectLine()
        EnableEvent(False)
        ConditionSelectedLine = 0
    End Sub

    Private Sub lsvLines_MouseClick(sender As Object, e As MouseEventArgs) Handles lsvLines.MouseClick
        If e.Button = MouseButtons.Right Then cmsLines.Show(New Point(Control.MousePosition.X, Control.MousePosition.Y))
    End Sub

    Private Sub tsmEditLine_Click(sender As Object, e As EventArgs) Handles tsmEditLine.Click
        If lsvLines.SelectedItems.Count = 0 Then Exit Sub
        ConditionSelectedLine = CInt(lsvLines.SelectedItems(0).Name)
        ' The controls are enabled before UpdateSelectLine fills them with the chosen line.
        EnableEvent(True)
        UpdateSelectLine()
    End Sub

    Private Sub cmbAction_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAction.SelectedIndexChanged
        Dim txt As String = ""

        ' All three types go back to index 0 first, so any variable a case does not set is left at
        ' that first entry. Each assignment raises cmbVarType1_SelectedIndexChanged, and index 0
        ' disables the value picker.
        cmbVarType1.SelectedIndex = 0
        cmbVarType2.SelectedIndex = 0
        cmbVarType3.SelectedIndex = 0

        ' The same Condition_Action enum is compared against positions in whichever list cmbVoid
        ' loaded, so its members only make sense together with the current category.
        If cmbVoid.SelectedIndex = ActionType.Condition Then
            Select Case cmbAction.SelectedIndex
                Case Condition_Action.GetPlayerEquipment
                    ' Type 1 fills the value picker with 16 equipment slots through
                    ' cmbVarType1_SelectedIndexChanged.
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                    txt = "Function(Index, Var1) == Var2"

                Case Condition_Action.GetPlayerClass
                    cmbVarType1.SelectedIndex = 1 'Integer
                    txt = "GetPlayerClass(Index) == Var1"
                Case Condition_Action.GetPlayerItem
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                    txt = "GetPlayerItem(Var1) == Var2"
                Case Condition_Action.GetPlayerLevel
                    cmbVarType1.SelectedIndex = 1 'Integer
                    txt = "Player(index).GetLevel == Var1"
                Case Condition_Action.GetPlayerPVP
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 3 'Boolean
                    cmbVarType3.SelectedIndex = 1 'Integer
                    txt = "GetVariable{Var3 0:Global, 1:Local}(Index,Var1) = Var2"
                Case Condition_Action.GetMapNpcAlive
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 3 'Boolean
                    txt = "Pregunta si un Npc en el mapa esta vivo o muerto - If(NpcNum,Bool)"
                Case Condition_Action.GetScriptBoolean
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 2 'String
                Case Condition_Action.GetServerVariable
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 3 'Boolean
                    txt = "Verificar una variable del Servidor - (INT, BOL)"
                Case Condition_Action.GetPlayerLanguage
                    cmbVarType1.SelectedIndex = 2 'String
                    txt = "Compara el lenguaje seleccionado del jugador Function==INT"
                Case Condition_Action.GetPlayerCard
                    cmbVarType1.SelectedIndex = 1 'Integer
                Case Condition_Action.GetPlayerTemp
                    cmbVarType1.SelectedIndex = 2 'String
                    txt = "Usalo para llamar valores del TempPlayer"
                Case Condition_Action.isFreeInvSlot
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                ' These cases set no types and no hint, so all three types stay at index 0 and the
                ' label is cleared below.
                Case Condition_Action.GetPlayerItemValue
                Case Condition_Action.GetMapPlayers
            End Select
            ' Set after the Select, so a case that leaves txt empty clears the previous hint.
            lblParameters.Text = txt
        ElseIf cmbVoid.SelectedIndex = ActionType.Action Then
            Select Case cmbAction.SelectedIndex
                Case Condition_Action.Msg
                    txt = "Envia un mensaje en al chat del jugador - Then(Message)"
                    cmbVarType1.SelectedIndex = 2 'String
                Case Condition_Action.GiveVitals
                    txt = "Incrementa o decrementa la vida del jugador - Then(Index, HP/MP/EXP, comboSlot, Increase/Decrease)"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                    cmbVarType3.SelectedIndex = 3 'Boolean
                Case Condition_Action.Give_Del_Item
                    txt = "Give/Delete a item to a player or map, usage:" & vbCrLf & "                Action(Index, Int[1], Int[2], Int[3]) Item, comboSlot, Give[0]|Delete[1]"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                    cmbVarType3.SelectedIndex = 1 'Integer
                Case Condition_Action.Give_Del_Skill
                    txt = "Give/Delete a spell to a player, usage:" & vbCrLf & "                Action(Index, Int[1], Int[2]) Spell, Give[0]|Delete[1]"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                Case Condition_Action.OpenShop
                    lblParameters.Text = "Open/Close a shop to a player, usage:" & vbCrLf & "                Action(Index, Int[1], Int[2]) Shop, Open[0]|Close[1]"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                Case Condition_Action.PlaySound
                    txt = "Play a sound to a player or map, usage:" & vbCrLf & "                Action(Index, Int[1], Int[2], Int[3]) Sound, X, Y" & vbCrLf & "NOTE: Use -1 on X and Y to send a 2D Sound."
                    cmbVarType1.SelectedIndex = 2 'String
                    cmbVarType2.SelectedIndex = 1 'Integer
                    cmbVarType3.SelectedIndex = 1 'Integer
                Case Condition_Action.SetTimer
                    txt = "Set a timer to a player or map, usage:" & vbCrLf & "                Action(Index, Int[1]) Time in miliseconds"
                    cmbVarType1.SelectedIndex = 1 'Integer
                Case Condition_Action.SetVariable
                    txt = "Set a variable to player, usage:" & vbCrLf & "                Action(Index, Int[1], Bol[2], Int[3]) LocalVar, Boolean, Perma/Temp"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 3 'Boolean
                    cmbVarType3.SelectedIndex = 1 'Integer
                Case Condition_Action.PlayerWarp
                    txt = "Warp a player to map, usage:" & vbCrLf & "                Action(Index, Int[1], Vec[2]) Map, Position(X;Y)"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 4 'Vector
                Case Condition_Action.Give_TakeQuest
                    txt = "Add/Del a quest to a player, usage:" & vbCrLf & "                Action(Index, Int[1], Vec[2]) Map, Position(X;Y)"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                Case Condition_Action.SetConditionSprite
                    txt = "Set Sprite"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                    cmbVarType3.SelectedIndex = 1 'Integer
                Case Condition_Action.ShowBubble
                    txt = "Create a bubble msg"
                    cmbVarType1.SelectedIndex = 2 'String
                Case Condition_Action.GiveRecipe
                    txt = "Give or take a recipe: Var1#Recipe, Var2#Mode"
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType2.SelectedIndex = 1 'Integer
                Case Condition_Action.ShowAnimation
                    txt = "Show an animation: Var1#Animation, Var2#CustomPosition(Player position by default)"
                    cmbVarType1.SelectedIndex = 1
                    cmbVarType2.SelectedIndex = 4
                Case Condition_Action.ResetPuzzle
                    txt = "Reset a puzzle of current map: Var1#Puzzle"
                    cmbVarType1.SelectedIndex = 1
                Case Condition_Action.SpawnMob
                    txt = "Spawn a NPC on current map: Var1#NPC, Var2#CustomPosition"
                    cmbVarType1.SelectedIndex = 1
                    cmbVarType2.SelectedIndex = 4
                Case Condition_Action.Slide
                    txt = "Force to move player to a direction: Var1#Direction"
                    cmbVarType1.SelectedIndex = 1
                Case Condition_Action.Join_PQ
                    txt = "Join in a Party Quest: Var1#PartyQuest"
                    cmbVarType1.SelectedIndex = 1
                Case Condition_Action.Party_Quest_Warp
                    txt = "Warp a entire Party in a Party Quest: Var1#Map, Var2#CustomPosition"
                    cmbVarType1.SelectedIndex = 1
                    cmbVarType2.SelectedIndex = 4 'Vector
                Case Condition_Action.NextPQStage
                    txt = "Move to next stage in a Party Quest: Var1#PQStage"
                    cmbVarType1.SelectedIndex = 1
                Case Condition_Action.Leader_Warp
                    txt = "Warp the leader of Party: Var1#Map, Var2#CustomPosition"
                    cmbVarType1.SelectedIndex = 1
                    cmbVarType2.SelectedIndex = 4 'Vector
                Case Condition_Action.TutorialMsg
                    txt = "Show a tutorial guide: Var1#Sprite, Var2#Text"
                    cmbVarType1.SelectedIndex = 1
                    cmbVarType2.SelectedIndex = 2 'String
                Case Condition_Action.AddElement
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType1.SelectedIndex = 3
                Case Condition_Action.ShowDialogue
                    cmbVarType1.SelectedIndex = 4 'Vector
                    txt = "Muestra la interfaz de dialogo: Var1 VEC, STR"
                Case Condition_Action.ChangeBackground
                    cmbVarType1.SelectedIndex = 1 'Integer
                Case Condition_Action.OpenInterface
                    cmbVarType1.SelectedIndex = 1 'Integer
                Case Condition_Action.FestivalBoss
                    cmbVarType1.SelectedIndex = 1 'Integer
                    txt = "Cambia el timer de la zona Festival: Var1 INT"
                Case Condition_Action.GiveCard
                    cmbVarType1.SelectedIndex = 1 'Integer
                    cmbVarType1.SelectedIndex = 3 'Boolean
                    txt = "Agregar/Quitar una Carta"
                Case Condition_Action.MasterSkill
                    cmbVarType1.SelectedIndex = 1 'Integer
                    txt = "Masterizar una Skill: Var1 INT"
                Case Condition_Action.GivePin
                    cmbVarType1.SelectedIndex = 1 'Integer
                    txt = "Give Pin: Var1 INT"
                ' Any Action position without a case of its own gets this hint, and its types stay
                ' at index 0.
                Case Else
                    txt = "Syntaxis Error: Not selected a function"
            End Select
            lblParameters.Text = txt
        End If
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        If lsvLines.SelectedItems.Count <= 0 Then Exit Sub
        ' The selected line number is stored before the EditorIndex check, and DelSelectLine then
        ' works on ConditionSelectedLine.
        ConditionSelectedLine = CInt(lsvLines.SelectedItems(0).Name)
        If EditorIndex = 0 Then Exit Sub
        DelSelectLine()
    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem.Click
        If EditorIndex = 0 Then Exit Sub

        Dim IsChoice As Boolean
        Dim LineNum As Integer

        ' With nothing selected, LineNum stays 0 and the new line is appended.
        If lsvLines.SelectedItems.Count > 0 Then LineNum = CInt(lsvLines.SelectedItems(0).Name)
        With Condition(EditorIndex)
            ' If the line the insertion follows is a choice, the new line is turned into a choice
            ' option further down.
            If .Line(LineNum).Void = ActionType.Choice Then IsChoice = True
            If LineNum = lsvLines.Items.Count Or lsvLines.SelectedItems.Count = 0 Then
                'Último registro
                If CopyCondition > 0 Then
                    .Line(lsvLines.Items.Count + 1) = .Line(CopyCondition)
                    tsmCopy.Text = "Copy"
                Else
                    .Line(lsvLines.Items.Count + 1).Void = ActionType.Condition
                End If
            Else
                'Registro intermedio
                Dim Cache() As ActionRec
                ' The array is copied before lines are shifted, so the old contents can still be
                ' read while later slots are overwritten.
                Cache = .Line.Clone

                ' The slot after the selected line is reset to a blank Condition line with Var and
                ' VarType sized 0 to 5.
                .Line(LineNum + 1) = Nothing
                ReDim .Line(LineNum + 1).Var(5)
                ReDim .Line(LineNum + 1).VarType(5)
                .Line(LineNum + 1).Void = ActionType.Condition

                For i As Integer = LineNum + 2 To lsvLines.Items.Count + 1
                    .Line(i) = Cache(i - 1)
                Next

                If CopyCondition > 0 Then
                    ' Reads from the copy taken before the shift, so the pasted line is the one
                    ' that sat at CopyCondition before the insert, even if it has now moved.
                    .Line(LineNum + 1) = Cache(CopyCondition)
                    tsmCopy.Text = "Copy"
                End If

                For i As Integer = 1 To 150
                    If .Line(i).NextLine > 0 Then
                        If .Line(i).NextLine >= LineNum + 1 Then .Line(i).NextLine += 1
                    End If
                Next

            End If

            ' A plain insert after a choice creates a new option: Void 2, ActionType 0, the text
            ' "New Choice" as a type-2 first variable, and a jump to the line right after it.
            ' Pasting skips this.
            If IsChoice And CopyCondition = 0 Then
                LineNum += 1
                .Line(LineNum).IsChoice = True
                .Line(LineNum).Void = 2
                .Line(LineNum).ActionType = 0
                .Line(LineNum).Var(1) = "New Choice"
                .Line(LineNum).VarType(1) = 2
                .Line(LineNum).NextLine = LineNum + 1
            End If
        End With
        ' The pending copy is used up whether or not it was pasted, and ClearLines(0) redraws the
        ' list.
        CopyCondition = 0
        ClearLines(0)
    End Sub

    Private Sub tsmChange_Click(sender As Object, e As EventArgs) Handles tsmChange.Click
        If VarIndex > 0 And EditorIndex > 0 Then
            ' Loads the chosen variable's current name into the text box. It is stored only when
            ' btnSaveVariables is pressed.
            txtVariableName.Text = ConditionVars(VarIndex)
        Else
            MsgBox("Select a var of the list.")
        End If
    End Sub

    Private Sub btnCancelVariables_Click(sender As Object, e As EventArgs) Handles btnCancelVariables.Click
        txtVariableName.Text = "" : VarIndex = 0
    End Sub

    Private Sub btnSaveVariables_Click(sender As Object, e As EventArgs) Handles btnSaveVariables.Click
        ' Blank names are rejected, so a variable cannot be cleared from here.
        If txtVariableName.Text = Nothing Or txtVariableName.Text = "" Then Exit Sub
        If VarIndex > 0 And EditorIndex > 0 Then
            ConditionVars(VarIndex) = txtVariableName.Text
            lstVariables.Items.Clear()
            ' The list is rebuilt with all 100 slots as "n: name", which keeps list position + 1
            ' equal to the ConditionVars slot that VarIndex relies on.
            For i As Integer = 1 To 100
                lstVariables.Items.Add(i & ": " & ConditionVars(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets up the line menu before showing it. The Edit, BreakPoint, Delete and Move entries are
    ''' shown only when a line is selected, while Add and Copy stay available.
    ''' </summary>
    Private Sub lsvLines_MouseDown(sender As Object, e As MouseEventArgs) Handles lsvLines.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim lin As Integer
            Dim b As Boolean
            If lsvLines.SelectedItems.Count > 0 Then
                b = True
                lin = CInt(lsvLines.SelectedItems(0).Name)
                ' The Edit entry shows the target line number, and the breakpoint entry's text
                ' follows that line's BreakPoint flag.
                tsmEditLine.Text = "Edit #" & lin
                If Condition(EditorIndex).Line(lin).BreakPoint Then
                    tsmBreakPoint.Text = "Del BreakPoint"
                Else
                    tsmBreakPoint.Text = "BreakPoint"
                End If
            Else
                b = False
            End If

            tsmBreakPoint.Visible = b
            tsmEditLine.Visible = b
            DeleteToolStripMenuItem.Visible = b
            tsmMove.Visible = b

            cmsLines.Show(New Point(Control.MousePosition.X, Control.MousePosition.Y))
        End If
    End Sub

    Private Sub numTexture_ValueChanged(sender As Object, e As EventArgs) Handles numTexture.ValueChanged
        Condition(EditorIndex).Sprite.Pic = numTexture.Value
    End Sub

    Private Sub cmbTexture_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTexture.SelectedIndexChanged
        Condition(EditorIndex).Sprite.Type = cmbTexture.SelectedIndex
        Select Case cmbTexture.SelectedIndex
            Case 0 '=Character
                ' Only the Character type resets the limit, to the count of npc graphics. Other
                ' types keep the previous Maximum.
                numTexture.Maximum = GraphicFiles(MyTexture.npc).Max
        End Select
    End Sub

    Private Sub tsmBreakPoint_Click(sender As Object, e As EventArgs) Handles tsmBreakPoint.Click
        If EditorIndex <= 0 Then Exit Sub

        Dim Lin As Integer
        ' Lin stays 0 when nothing is selected, and the next check then exits.
        If lsvLines.SelectedItems.Count > 0 Then Lin = CInt(lsvLines.SelectedItems(0).Name)
        If Lin <= 0 Then Exit Sub
        ' The flag is set on the local copy and the line number is sent through SendBreakPoint.
        Condition(EditorIndex).Line(Lin).BreakPoint = True
        SendBreakPoint(Lin)
    End Sub

    Private Sub tsmMoveUp_Click(sender As Object, e As EventArgs) Handles tsmMoveUp.Click
        Dim i As Integer
        If lsvLines.SelectedItems.Count > 0 Then
            i = CInt(lsvLines.SelectedItems(0).Name)
        Else
            MsgBox("Select a line")
            Exit Sub
        End If
        If i <= 0 Then Exit Sub
        ' Lines whose Void is None are never moved.
        If Condition(EditorIndex).Line(i).Void = ActionType.None Then Exit Sub

        If i > 1 Then
            If i < 150 Then
                With Condition(EditorIndex)
                    Dim Action1 As ActionRec = .Line(i)
                    Dim Action2 As ActionRec = .Line(i - 1)
                    .Line(i - 1) = Action1
                    .Line(i) = Action2
                    ClearLines(0)
                End With

            End If
        End If
    End Sub

    Private Sub tsmMoveDown_Click(sender As Object, e As EventArgs) Handles tsmMoveDown.Click
        Dim i As Integer
        ' SelectedItems(0) throws when nothing is selected, and the Catch turns that into the
        ' prompt.
        Try
            i = CInt(lsvLines.SelectedItems(0).Name)
        Catch ex As Exception
            MsgBox("Select a line")
            Exit Sub
        End Try
        If i <= 0 Then Exit Sub
        If Condition(EditorIndex).Line(i).Void = ActionType.None Then Exit Sub

        ' Keeping i below 150 keeps i + 1 within the line capacity. The line is swapped with the
        ' one below it, and ClearLines(0) redraws.
        If i < 150 Then
            With Condition(EditorIndex)
                Dim Action1 As ActionRec = .Line(i)
                Dim Action2 As ActionRec = .Line(i + 1)
                .Line(i + 1) = Action1
                .Line(i) = Action2
                ClearLines(0)
            End With

        End If
    End Sub

    Private Sub numPosX_ValueChanged(sender As Object, e As EventArgs) Handles numPosX.ValueChanged
        Condition(EditorIndex).Sprite.MyFrame.X = numPosX.Value
    End Sub

    Private Sub numPosY_ValueChanged(sender As Object, e As EventArgs) Handles numPosY.ValueChanged
        Condition(EditorIndex).Sprite.MyFrame.Y = numPosY.Value
    End Sub

    ''' <summary>
    ''' Each change rereads every item's check state and maps item positions to flags through
    ''' ConditionList, so the order of the items must match that enum.
    ''' </summary>
    Private Sub chkCondition_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkCondition.SelectedIndexChanged
        Dim myChecked As Boolean
        For i As Integer = 0 To chkCondition.Items.Count - 1
            myChecked = chkCondition.GetItemChecked(i)
            Select Case i
                Case ConditionList.ShowName
                    Condition(EditorIndex).ShowName = myChecked
                Case ConditionList.OnJoin
                    Condition(EditorIndex).OnJoin = myChecked
            End Select
        Next
    End Sub

    Private Sub txtMeetReq_TextChanged(sender As Object, e As EventArgs) Handles txtMeetReq.TextChanged
        Condition(EditorIndex).MeetReq = txtMeetReq.Text
    End Sub

    Private Sub tsmCopy_Click(sender As Object, e As EventArgs) Handles tsmCopy.Click
        ' The menu text also works as state. Copy stores the line number in CopyCondition and
        ' switches to Paste. Paste runs the Add handler, which inserts the copy and switches the
        ' text back.
        Select Case tsmCopy.Text
            Case "Copy"
                If lsvLines.SelectedItems.Count <= 0 Then Exit Sub
                ConditionSelectedLine = CInt(lsvLines.SelectedItems(0).Name)
                If EditorIndex = 0 Then Exit Sub
                CopyCondition = ConditionSelectedLine

                tsmCopy.Text = "Paste"
            Case "Paste"
                AddToolStripMenuItem.PerformClick()
        End Select
    End Sub

    Private Sub cmbMask_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMask.SelectedIndexChanged
        Condition(EditorIndex).Sprite.Mask = cmbMask.SelectedIndex

    End Sub

    Private Sub cmbVarType1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbVarType1.SelectedIndexChanged
        Select Case cmbVarType1.SelectedIndex
            ' Only the Integer type offers a picker. Its entry 0 is "None", so picker position
            ' equals the 1-based record number, and position 3 means record 3.
            Case 1 'Integer
                cmbVarValue1.Enabled = True
                cmbVarValue1.Items.Clear()
                cmbVarValue1.Items.Add("None")
                If cmbVoid.SelectedIndex = ActionType.Condition Then
                    Select Case cmbAction.SelectedIndex
                        Case Condition_Action.GetPlayerEquipment
                            ' Equipment has a fixed 16 slots, named through GetEquipmentName.
                            For i As Integer = 1 To 16
                                cmbVarValue1.Items.Add("#" & Str(i) & " " & GetEquipmentName(i)) 'Slot select
                            Next
                    End Select
                ElseIf cmbVoid.SelectedIndex = ActionType.Action Then
                    Select Case cmbAction.SelectedIndex
                        Case Condition_Action.Msg
                        Case Condition_Action.Give_Del_Item
                            For i As Integer = 1 To 2000
                                ' Listing stops at the first record with an empty name, so records
                                ' after a gap never appear in the picker.
                                If Item(i).Name = "" Then Exit For
                                cmbVarValue1.Items.Add(String.Format("#{0} {1}", Str(i), Item(i).Name))
                            Next
                        Case Condition_Action.Give_Del_Skill
                            For i As Integer = 1 To 255
                                If Spell(i).Name = "" Then Exit For
                                cmbVarValue1.Items.Add("#" & Str(i) & " " & Spell(i).Name)
                            Next
                        Case Condition_Action.OpenShop
                            For i As Integer = 1 To 255
                                If Shop(i).Name = "" Then Exit For
                                cmbVarValue1.Items.Add("#" & Str(i) & " " & Shop(i).Name)
                            Next
                        Case Condition_Action.Give_TakeQuest
                            For i As Integer = 1 To 255
                                If Quest(i).Name = "" Then Exit For
                                cmbVarValue1.Items.Add("#" & Str(i) & " " & Quest(i).Name)
                            Next
                        Case Condition_Action.GiveRecipe
                            For i As Long = 1 To 255
                                If Crafting(i).Name = "" Then Exit For
                                cmbVarValue1.Items.Add("#" & Str(i) & " " & Crafting(i).Name)
                            Next
                        Case Condition_Action.GiveVitals
                    End Select
                End If
            Case Else
                cmbVarValue1.Enabled = False
        End Select
    End Sub

    Private Sub cmbVarValue1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbVarValue1.SelectedIndexChanged
        Select Case cmbVarType1.SelectedIndex
            Case 1
                If cmbVoid.SelectedIndex = ActionType.Action Then
                    Select Case cmbAction.SelectedIndex
                        Case Condition_Action.Give_Del_Item, Condition_Action.Give_Del_Skill, Condition_Action.OpenShop, Condition_Action.Give_TakeQuest, Condition_Action.GiveRecipe
                            ' Writes the picker position as the value. Choosing the fifth entry
                            ' after "None" puts 5 into txtVarValue1, and choosing "None" puts 0.
                            txtVarValue1.Text = cmbVarValue1.SelectedIndex
                    End Select
                ElseIf cmbVoid.SelectedIndex = ActionType.Condition Then
                    Select Case cmbAction.SelectedIndex
                        Case Condition_Action.GetPlayerEquipment
                            txtVarValue1.Text = cmbVarValue1.SelectedIndex
                    End Select
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Locks or unlocks the whole line editor. Unlike the cmbVoid handler, this also covers
    ''' cmbVoid, btnCancelAction and cmbToEntity.
    ''' </summary>
    Public Sub EnableEvent(Bool As Boolean)
        cmbVarType1.Enabled = Bool
        cmbVarType2.Enabled = Bool
        cmbVarType3.Enabled = Bool
        txtVarValue1.Enabled = Bool
        txtVarValue2.Enabled = Bool
        txtVarValue3.Enabled = Bool
        numNextLine.Enabled = Bool
        cmbAction.Enabled = Bool
        cmbVoid.Enabled = Bool
        btnSaveAction.Enabled = Bool
        btnCancelAction.Enabled = Bool
        chkActions.Enabled = Bool
        cmbToEntity.Enabled = Bool
        cmbModifier.Enabled = Bool
    End Sub

    Private Sub numFaceset_ValueChanged(sender As Object, e As EventArgs) Handles numFaceset.ValueChanged
        Condition(EditorIndex).Faceset = numFaceset.Value
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        ' The match is not case-sensitive and runs over every entry. Each match becomes the
        ' selection in turn, so the last matching entry stays selected. Selecting it does not
        ' raise Click, so the condition is not loaded.
        Dim index As Integer = lstIndex.Items.Count - 1
        If Len(txtSearch.Text) > 0 Then
            Dim t As String
            For i As Integer = 0 To index
                t = lstIndex.Items(i)
                If InStr(t.ToLower, txtSearch.Text.ToLower) Then
                    lstIndex.SelectedItem = t
                End If
            Next
        End If
    End Sub

    Private Sub numWidth_ValueChanged(sender As Object, e As EventArgs) Handles numWidth.ValueChanged
        Condition(EditorIndex).Sprite.Width = numWidth.Value
    End Sub

    Private Sub numHeight_ValueChanged(sender As Object, e As EventArgs) Handles numHeight.ValueChanged
        Condition(EditorIndex).Sprite.Height = numHeight.Value
    End Sub

    Private Sub cmbSwitch_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSwitch.SelectedIndexChanged
        Condition(EditorIndex).Switch = cmbSwitch.SelectedIndex
    End Sub

    Private Sub numOffsetX_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetX.ValueChanged
        Condition(EditorIndex).Sprite.Offset.x = numOffsetX.Value
    End Sub

    Private Sub numOffSetY_ValueChanged(sender As Object, e As EventArgs) Handles numOffSetY.ValueChanged
        Condition(EditorIndex).Sprite.Offset.y = numOffSetY.Value
    End Sub

    Private Sub chkBlocked_CheckedChanged(sender As Object, e As EventArgs) Handles chkBlocked.CheckedChanged
        ' Bool(0) holds the blocked flag.
        Condition(EditorIndex).Bool(0) = chkBlocked.Checked
    End Sub

    Private Sub BtnClone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClone.Click
        ' Offers "0" as the default target, and the -1 positions let the dialog choose its own
        ' place.
        Dim strIndex As String = InputBox(String.Format("Selecciona el numero de evento donde vas a clonar el evento #{0} {1}:", EditorIndex, Condition(EditorIndex).Name), "Clonar Evento", "0", -1, -1)

        ' InputBox returns an empty string on Cancel, which also exits here, as does a number with no condition.
        If String.IsNullOrEmpty(strIndex) Or Not IsNumeric(strIndex) OrElse Int(strIndex) < 0 OrElse Int(strIndex) > UBound(Condition) Then
            Exit Sub
        End If

        ' The confirmation names both conditions. Any answer but Yes cancels the clone.
        If MsgBox(String.Format("¿Quieres clonar #{0} {1} en el evento #{2} {3}?", EditorIndex, Condition(EditorIndex).Name, Int(strIndex), Condition(Int(strIndex)).Name), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' The clone is requested through Send_AdminTask. The target index is passed as the text
        ' that was typed.
        Send_AdminTask(AdminTask.CloneEvent, EditorIndex, strIndex)
    End Sub

    Private Sub cmbNpc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNpc.SelectedIndexChanged
        Condition(EditorIndex).Npc = cmbNpc.SelectedIndex
    End Sub
End Class
