' Turns direction, vital, quest-task, equipment and condition-variable codes into display text,
' and fills editor forms and map-editor overlays from shared state. The form routines read the
' record picked by EditorIndex in the Condition or Quest arrays, and UpdateSelectLine also reads
' the line picked by ConditionSelectedLine. UpdateSelectLine loads a condition line into
' frmEditor_Condition and then snapshots it into CacheLine through CloneLine. The quest helpers
' rebuild frmQuest's lists and task panel. The drawing routines render cursor previews into
' GameWindow at the tile given by CurX and CurY.
Partial Module modGameEditors

    ''' <summary>
    ''' Maps a DirectionType value to a constant-style label, so DirectionType.Left gives
    ''' "DIR_LEFT"; any value outside the four cases returns the empty string tempName started with.
    ''' </summary>
    Public Function GetDirName(ByVal Dir As Integer) As String
        Dim tempName As String = ""

        Select Case Dir
            Case DirectionType.Up
                tempName = "DIR_UP"
            Case DirectionType.Down
                tempName = "DIR_DOWN"
            Case DirectionType.Left
                tempName = "DIR_LEFT"
            Case DirectionType.Right
                tempName = "DIR_RIGHT"
        End Select

        GetDirName = tempName

        Return GetDirName
    End Function

    ''' <summary>
    ''' Only Num 1 has named states: MyType 0, 1 and 2 give "Unstarted", "Started" and "Completed".
    ''' Any other Num or MyType returns the literal text "Nothing", not a null reference, so (1, 2)
    ''' gives "Completed" and (2, 0) gives "Nothing".
    ''' </summary>
    Function GetVarConsName(ByVal Num As Integer, ByVal MyType As Byte) As String
        Dim tempName As String

        Select Case Num
            Case 1
                Select Case MyType
                    Case 0

                        tempName = "Unstarted"
                    Case 1

                        tempName = "Started"
                    Case 2

                        tempName = "Completed"
                    Case Else
                        tempName = "Nothing"
                End Select
            Case Else
                tempName = "Nothing"
        End Select

        GetVarConsName = tempName

        Return GetVarConsName
    End Function

    ''' <summary>
    ''' Vital is passed ByRef but only read. Unknown vitals return the literal text "Nothing" rather
    ''' than a null string.
    ''' </summary>
    Function getVitalName(ByRef Vital As Integer) As String

        Select Case Vital
            Case VitalType.HP
                Return "HP"
            Case VitalType.MP
                Return "MP"
            Case VitalType.EXP
                Return "EXP"
            Case Else
                getVitalName = "Nothing"
        End Select
    End Function

    ''' <summary>
    ''' Copies every field of the selected line of the condition being edited into the editor
    ''' controls, then snapshots that line into CacheLine. It does nothing when no line is selected
    ''' (ConditionSelectedLine 0 or below) or when the form is hidden.
    ''' </summary>
    Sub UpdateSelectLine()
        Dim i As Integer, t As Integer
        i = ConditionSelectedLine

        If i <= 0 Then Exit Sub

        With frmEditor_Condition

            If .Visible = False Then Exit Sub

            ' These SelectedIndex assignments expect each stored value to lie inside its combo's
            ' item range; WinForms rejects an index past the last item with an
            ' ArgumentOutOfRangeException.
            .cmbVoid.SelectedIndex = Condition(EditorIndex).Line(i).Void
            .cmbAction.SelectedIndex = Condition(EditorIndex).Line(i).ActionType
            .cmbModifier.SelectedIndex = Condition(EditorIndex).Line(i).Modifier
            .numNextLine.Value = Condition(EditorIndex).Line(i).NextLine
            .cmbToEntity.SelectedIndex = Condition(EditorIndex).Line(i).ToEntity

            ' Var and VarType are read 1-based here, so slots 1, 2 and 3 feed the first, second
            ' and third variable rows; slot 0 is not shown.
            t = 1

            .cmbVarType1.SelectedIndex = Condition(EditorIndex).Line(i).VarType(t)
            .txtVarValue1.Text = Condition(EditorIndex).Line(i).Var(t)

            t += 1

            .cmbVarType2.SelectedIndex = Condition(EditorIndex).Line(i).VarType(t)
            .txtVarValue2.Text = Condition(EditorIndex).Line(i).Var(t)

            t += 1

            .cmbVarType3.SelectedIndex = Condition(EditorIndex).Line(i).VarType(t)
            .txtVarValue3.Text = Condition(EditorIndex).Line(i).Var(t)

            ' Items of chkActions map by position: 0 Or, 1 And, 2 Else, 3 End, 4 IsChoice. Any
            ' items past index 4 are left untouched. Each flag is converted to an integer and used
            ' as the CheckState, where 0 is unchecked and 1 is checked.
            For t = 0 To .chkActions.Items.Count - 1
                Select Case t
                    Case 0

                        .chkActions.SetItemCheckState(t, CInt(Int(Condition(EditorIndex).Line(i).OrCode)))
                    Case 1

                        .chkActions.SetItemCheckState(t, CInt(Int(Condition(EditorIndex).Line(i).AndCode)))
                    Case 2

                        .chkActions.SetItemCheckState(t, CInt(Int(Condition(EditorIndex).Line(i).ElseCode)))
                    Case 3

                        .chkActions.SetItemCheckState(t, CInt(Int(Condition(EditorIndex).Line(i).EndCode)))
                    Case 4

                        .chkActions.SetItemCheckState(t, CInt(Int(Condition(EditorIndex).Line(i).IsChoice)))
                End Select
            Next

            Select Case Condition(EditorIndex).Line(i).VarType(1)
                Case 1

                    If IsNumeric(.txtVarValue1.Text) = True Then
                    End If
                ' When the first variable's type is anything but 1, the value combo is reset to
                ' its first entry.
                Case Else
                    .cmbVarValue1.SelectedIndex = 0
            End Select

            ' CacheLine receives a field-by-field copy of the line as it stood when the form was
            ' filled.
            CloneLine(CacheLine, Condition(EditorIndex).Line(i))

        End With
    End Sub

    ''' <summary>
    ''' Copies every field of Load into Save. When Save has no Var or VarType array yet, one is
    ''' allocated with upper bound 3. Elements 1 to 3 are then copied one at a time, so element 0 is
    ''' never copied and Load's arrays must reach index 3.
    ''' </summary>
    Sub CloneLine(ByRef Save As ActionRec, ByVal Load As ActionRec)
        Save.Void = Load.Void
        Save.NextLine = Load.NextLine
        Save.ActionType = Load.ActionType
        Save.EndCode = Load.EndCode
        Save.OrCode = Load.OrCode
        Save.AndCode = Load.AndCode
        Save.Modifier = Load.Modifier
        Save.ToEntity = Load.ToEntity
        Save.ElseCode = Load.ElseCode
        Save.IsChoice = Load.IsChoice

        Dim i As Integer
        i = 1

        ' Do…Loop Until runs its body before testing, so i takes the values 1, 2 and 3 and the
        ' loop stops once it becomes 4.
        Do
            If IsNothing(Save.Var) Then ReDim Preserve Save.Var(3)
            Save.Var(i) = Load.Var(i)

            If IsNothing(Save.VarType) Then ReDim Preserve Save.VarType(3)
            Save.VarType(i) = Load.VarType(i)

            i += 1
        Loop Until i > 3

        Save.BreakPoint = Load.BreakPoint
    End Sub

    ''' <summary>
    ''' Finds the Equipment slot that matches the type of Item(itemId). Item types not listed here,
    ''' such as non-wearables, leave i at its default 0, so 0 is returned for them.
    ''' </summary>
    Function GetEquipmentByNum(itemId As UShort) As Integer
        Dim i As Integer

        Select Case Item(itemId).Type
            Case ITEM_TYPE_ARMOR
                i = Equipment.Armor
            Case ITEM_TYPE_HELMET
                i = Equipment.Helmet
            Case ITEM_TYPE_LEGS
                i = Equipment.Legs
            Case ITEM_TYPE_GLOVE
                i = Equipment.Glove
            Case ITEM_TYPE_RING
                i = Equipment.Ring
            Case ITEM_TYPE_MASK
                i = Equipment.Mask
            Case ITEM_TYPE_CAPE
                i = Equipment.Cape
            Case ITEM_TYPE_SHOULDER
                i = Equipment.Shoulder
            Case ITEM_TYPE_EARRING
                i = Equipment.Earring
            Case ITEM_TYPE_NECKLACE
                i = Equipment.Necklace
            Case ITEM_TYPE_STRINGUER
                i = Equipment.Stringuer
            Case ITEM_TYPE_BELT
                i = Equipment.Belt
            Case ITEM_TYPE_MOUNT
                i = Equipment.Mount
            Case ITEM_TYPE_SHOES
                i = Equipment.Shoes
            Case ITEM_TYPE_WEAPON
                i = Equipment.Weapon
            Case ITEM_TYPE_SHIELD
                i = Equipment.Shield
        End Select

        GetEquipmentByNum = i

        Return GetEquipmentByNum
    End Function

    ''' <summary>
    ''' Returns the enum member's own name through ToString, so Equipment.Helmet gives "Helmet". A
    ''' slot value not listed returns Nothing, a null reference rather than text. Slot is ByRef but
    ''' only read.
    ''' </summary>
    Public Function GetEquipmentName(ByRef Slot As Byte) As String

        Select Case Slot
            Case Equipment.Armor
                Return Equipment.Armor.ToString
            Case Equipment.Cape
                Return Equipment.Cape.ToString
            Case Equipment.Mask
                Return Equipment.Mask.ToString
            Case Equipment.Belt
                Return Equipment.Belt.ToString
            Case Equipment.Glove
                Return Equipment.Glove.ToString
            Case Equipment.Helmet
                Return Equipment.Helmet.ToString
            Case Equipment.Legs
                Return Equipment.Legs.ToString
            Case Equipment.Mount
                Return Equipment.Mount.ToString
            Case Equipment.Necklace
                Return Equipment.Necklace.ToString
            Case Equipment.Ring
                Return Equipment.Ring.ToString
            Case Equipment.Shoulder
                Return Equipment.Shoulder.ToString
            Case Equipment.Shield
                Return Equipment.Shield.ToString
            Case Equipment.Shoes
                Return Equipment.Shoes.ToString
            Case Equipment.Stringuer
                Return Equipment.Stringuer.ToString
            Case Equipment.Earring
                Return Equipment.Earring.ToString
            Case Equipment.Weapon
                Return Equipment.Weapon.ToString
            Case Else
                GetEquipmentName = Nothing
        End Select

        Return GetEquipmentName
    End Function

    ''' <summary>
    ''' Task codes 1 to 5 map to fixed names, so 3 gives "Give"; every other code, 0 included,
    ''' returns "NoName".
    ''' </summary>
    Function GetQuestTaskName(ByVal Type As Byte) As String
        Dim tempName As String

        Select Case Type
            Case 1

                tempName = "Require"
            Case 2

                tempName = "Take"
            Case 3

                tempName = "Give"
            Case 4

                tempName = "Reward"
            Case 5

                tempName = "TaskTake"
            Case Else
                tempName = "NoName"
        End Select

        GetQuestTaskName = tempName

        Return GetQuestTaskName
    End Function

    ''' <summary>
    ''' Rebuilds lstReqClass with six rows: "None" first, then one row for each RequiredClass slot 1
    ''' to 5 of the edited quest. An empty slot (0) shows "-" and any other slot shows the trimmed
    ''' class name, so row k stands for slot k.
    ''' </summary>
    Sub UpdateQuestClass()
        Dim I As Long

        frmQuest.lstReqClass.Items.Clear()

        frmQuest.lstReqClass.Items.Add("None")

        For I = 1 To 5
            If Quest(EditorIndex).RequiredClass(I) = 0 Then
                frmQuest.lstReqClass.Items.Add("-")
            Else
                frmQuest.lstReqClass.Items.Add(Trim$(Classes(Quest(EditorIndex).RequiredClass(I)).Name))
            End If
        Next

    End Sub

    ''' <summary>
    ''' With CmbList False, lists the quests that match the filter chosen by rdbLevel or rdbClass
    ''' and cmbQuestList, counting them in lvl and summing their task EXP in Exp. With CmbList True,
    ''' it instead rebuilds the filter entries of cmbQuestList. Any exception is handed to
    ''' GetExceptionInfo.
    ''' </summary>
    Sub updateQuestList(ByVal CmbList As Boolean)
        Dim I As Integer
        Dim x As Integer
        Dim y As Integer
        Dim lvl As Integer
        Dim Exp As Integer
        Dim z As Integer

        Try
            ' Only editor mode 7 uses this list; any other mode returns before the form is
            ' touched.
            If Editor <> 7 Then Exit Sub

            With frmQuest
                If CmbList = False Then
                    .lstQuestList.Items.Clear()
                    If .rdbLevel.Checked = True Then

                        ' Add names
                        For I = 1 To 255
                            ' Combo index 0 is "Non-level required" and index n is "Sort by level
                            ' n", so the selected index is compared directly with RequiredLevel.
                            ' Quests with an empty name are skipped.
                            If Quest(I).Name <> vbNullString And Quest(I).RequiredLevel = .cmbQuestList.SelectedIndex Then
                                lvl = lvl + 1
                                .lstQuestList.Items.Add(lvl & ": " & Quest(I).Name)

                                ' Adds RewardEXP for tasks 1 to 10 and stops before the first task
                                ' flagged QuestEnd, so that task's reward is excluded. For
                                ' example, tasks giving 50 and 30 followed by an end task add 80.
                                For x = 1 To 10
                                    If Quest(I).Task(x).QuestEnd Then Exit For
                                    Exp = Exp + Quest(I).Task(x).RewardEXP
                                Next

                            End If
                        Next
                    ElseIf .rdbClass.Checked = True Then
                        For I = 1 To 255
                            ' z counts, for this quest, the class slots that match the selected
                            ' index while holding 0. That only happens when index 0, "Non-class
                            ' required", is selected.
                            z = 0
                            For x = 1 To Max_Classes
                                ' A nonzero match lists the quest right away, once for each slot
                                ' that holds the selected class.
                                If Quest(I).RequiredClass(x) = .cmbQuestList.SelectedIndex Then
                                    If Quest(I).RequiredClass(x) > 0 Then
                                        lvl = lvl + 1
                                        .lstQuestList.Items.Add(lvl & ": " & Quest(I).Name)
                                        For y = 1 To 10
                                            If Quest(I).Task(y).QuestEnd Then Exit For
                                            Exp = Exp + Quest(I).Task(y).RewardEXP
                                        Next
                                    Else
                                        z = z + 1
                                    End If
                                End If
                            Next

                            ' The quest is listed as class-free when it has a name and its count
                            ' of empty slots equals UBound of RequiredClass. For example, with
                            ' five slots checked and an upper bound of 5, a quest whose five slots
                            ' are all 0 reaches z = 5 and is added.
                            If Quest(I).Name <> vbNullString And z = UBound(Quest(I).RequiredClass) Then
                                lvl = lvl + 1
                                .lstQuestList.Items.Add(lvl & ": " & Quest(I).Name)

                                For x = 1 To 10
                                    If Quest(I).Task(x).QuestEnd Then Exit For
                                    Exp = Exp + Quest(I).Task(x).RewardEXP
                                Next

                            End If
                        Next
                    End If
                Else
                    If CmbList = True Then
                        .cmbQuestList.Items.Clear()
                        If .rdbLevel.Checked = True Then
                            ' Entries are added from 0 upward so that each combo index equals the
                            ' level, or the class number, that the list branch compares against.
                            For I = 0 To MAX_LEVELS
                                If I > 0 Then
                                    .cmbQuestList.Items.Add("Sort by level " & I)
                                Else
                                    .cmbQuestList.Items.Add("Non-level required")
                                End If
                            Next
                        ElseIf .rdbClass.Checked = True Then
                            For I = 0 To Max_Classes
                                If I > 0 Then
                                    .cmbQuestList.Items.Add("Sort by class " & GetClassName(I))
                                Else
                                    .cmbQuestList.Items.Add("Non-class required")
                                End If
                            Next
                        End If
                    End If
                End If
                ' In the CmbList True branch both counters are still 0, so the labels read
                ' "Experience: 0" and "Count: 0" until the list is filled again.
                .lblQuestListExperience.Text = "Experience: " & Exp
                .lblQuestCount.Text = "Count: " & lvl
            End With

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Shows one task of a quest in frmQuest in three phases. It first resets and disables the
    ''' task-specific controls, then fills the fields every task shares. Finally, by the task's
    ''' order value, it re-enables only the controls that type uses and loads their values.
    ''' </summary>
    Sub LoadTask(ByVal QuestNum As Integer, ByVal TaskNum As Integer)
        Dim curTask As TaskRec = Quest(QuestNum).Task(TaskNum)

        With frmQuest
            ' The reset comes first so that a control left over from a previously loaded task type
            ' does not keep an old value.
            .scrlNPC.Value = 0
            .cmbItem.SelectedIndex = 0
            .scrlMap.Value = 0
            .scrlResource.Value = 0
            .scrlAmount.Value = 0
            .numCalaveraReward.Value = 0
            .cmbRecipe.SelectedIndex = 0
            .cmbSpellRewardMod.SelectedIndex = 0

            ' The language index is used below to pick the quote text, so a missing selection (-1)
            ' is forced to the first language.
            If .cmbLanguage.SelectedIndex < 0 Then .cmbLanguage.SelectedIndex = 0

            ' cmbCondition is cleared only when Int(2) is 0; otherwise the Condition case below
            ' sets it from Int(2).
            If curTask.Int(2) = 0 Then
                .cmbCondition.SelectedIndex = 0
            End If

            .scrlNPC.Enabled = False
            .cmbItem.Enabled = False
            .scrlMap.Enabled = False
            .scrlResource.Enabled = False
            .scrlAmount.Enabled = False
            .cmbRecipe.Enabled = False
            .cmbSpellUse.Enabled = False
            ' AutoComplete stays editable by default. The Speak and Refine types force it checked
            ' and lock it.
            .chkAutoComplete.Enabled = True
            .cmbPartyQuest.Enabled = False
            .cmbCondition.Enabled = False

            .txtTaskLog.Text = Trim$(curTask.TaskLog)
            .chkEnd.Checked = curTask.QuestEnd
            .chkAutoComplete.Checked = curTask.AutoComplete
            ' cmbSpellRewardMod was just reset to 0, so this always loads spell-reward slot 0.
            .scrlSpell.Value = curTask.SpellReward(.cmbSpellRewardMod.SelectedIndex)
            .scrlExp.Value = curTask.RewardEXP
            .cmbRecipeReward.SelectedIndex = curTask.RewardRecipe
            .cmbVariable.SelectedIndex = curTask.RewardVariable
            .numCalaveraReward.Value = curTask.RewardCalavera
            .cmbElementReward.SelectedIndex = curTask.ElementReward
            .cmbTutorial.SelectedIndex = curTask.Tutorial
            ' The task's Int array is used by position: 1 for the award, 2 for the condition and 3
            ' for the animation.
            .cmbAwardReward.SelectedIndex = curTask.Int(1)
            .scrlAnimation.Value = curTask.Int(3)
            .numTaskImage.Value = curTask.Image
            .txtTaskVector.Text = VectorXYToString(curTask.ImageVec)

            ' optDialog shows the start quote and Sprite(0), and optDialog2 shows the end quote
            ' and Sprite(1). With neither checked, the quote box and sprite keep whatever they
            ' held before.
            If .optDialog.Checked = True Then
                .txtQuote.Text = curTask.StartQuote(.cmbLanguage.SelectedIndex)
                .numSprite.Value = curTask.Sprite(0)
            ElseIf .optDialog2.Checked = True Then
                .txtQuote.Text = curTask.EndQuote(.cmbLanguage.SelectedIndex)
                .numSprite.Value = curTask.Sprite(1)
            End If

            ' The maximum is set before Value is assigned, so warp map numbers up to 300 fit the
            ' scroll range.
            .scrlMapWarp.Maximum = 300
            .scrlMapWarp.Value = curTask.reward.warp.mapnum
            .txtMapWarpPosition.Text = VectorXYToString(curTask.reward.warp.position)

            ' Each case enables and fills only the controls its task type needs; a type not listed
            ' leaves every task-specific control disabled and reset.
            Select Case curTask.order
                Case TaskType.Talk, TaskType.Deceased
                    .scrlNPC.Enabled = True
                    .scrlNPC.Value = curTask.npc
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Give_Item, TaskType.Make
                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Speak
                    .scrlNPC.Enabled = True
                    .scrlNPC.Value = curTask.npc
                    .chkAutoComplete.Checked = True
                    .chkAutoComplete.Enabled = False
                Case TaskType.Goto_Map
                    .scrlMap.Enabled = True
                    .scrlMap.Value = curTask.Map
                Case TaskType.Refine
                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                    .scrlNPC.Enabled = True
                    .scrlNPC.Value = curTask.npc
                    .chkAutoComplete.Checked = True
                    .chkAutoComplete.Enabled = False
                Case TaskType.Kill
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Harvest
                    .scrlResource.Enabled = True
                    .scrlResource.Value = curTask.Resource
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Buy
                    .scrlNPC.Enabled = True
                    .scrlNPC.Value = curTask.npc
                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Sell, TaskType.Use_Item
                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Gather
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Level
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Craft
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                    .cmbRecipe.Enabled = True
                    .cmbRecipe.SelectedIndex = curTask.Recipe
                Case TaskType.Spell_Use
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                    .cmbSpellUse.Enabled = True
                    .cmbSpellUse.SelectedIndex = curTask.SpellUse
                Case TaskType.Party_Quest
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                    .cmbPartyQuest.Enabled = True
                    .cmbPartyQuest.SelectedIndex = curTask.PartyQuest
                Case TaskType.Collect
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item
                Case TaskType.Earth_Quake
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Enchant
                    .scrlNPC.Enabled = True
                    .scrlNPC.Value = curTask.npc
                ' The literal value 18 is handled like the item-and-amount task types.
                Case 18

                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item

                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Condition
                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                    .cmbCondition.Enabled = True
                    .cmbCondition.SelectedIndex = curTask.Int(2)
                Case TaskType.Map_Kill
                    .scrlMap.Enabled = True
                    .scrlMap.Value = curTask.Map
                    .scrlNPC.Enabled = True
                    .scrlNPC.Value = curTask.npc
                Case TaskType.HealHP

                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item

                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.Travel

                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item

                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount
                Case TaskType.GoTo_SafeZone
                    .cmbItem.Enabled = True
                    .cmbItem.SelectedIndex = curTask.Item

                    .scrlAmount.Enabled = True
                    .scrlAmount.Value = curTask.Amount

                    .scrlMap.Enabled = True
                    .scrlMap.Value = curTask.Map
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Draws the first 32×32 cell of the selected map-animation texture at GlobalX, GlobalY. It
    ''' draws only when RenderMapAnimation is set and the sprite number does not exceed the
    ''' animation graphics count in GraphicFiles.
    ''' </summary>
    Public Sub renderCursorMapAnim()
        If RenderMapAnimation = True And frmEditor_MapAnimation.scrlSprite.Value <= GraphicFiles(MyTexture.animation).Max Then

            modGraphics.RenderTexture(Tex_MapAnim(frmEditor_MapAnimation.scrlSprite.Value), GlobalX, GlobalY, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        End If
    End Sub

    ''' <summary>
    ''' Moves the editor's X and Y scrollbars to the cursor tile. This happens only when the form is
    ''' visible, the map-animation box is ticked, a record is chosen (scrlNum above 0), the chosen
    ''' map is the player's current map and a sprite is selected.
    ''' </summary>
    Public Sub SetMapAnimCursor()
        With frmEditor_MapAnimation

            If .Visible = False Then Exit Sub

            If .chkMapAnimation.Checked = True Then
                If .scrlNum.Value > 0 And .scrlMapNum.Value = Player(MyIndex).GetMap() Then
                    If .scrlSprite.Value > 0 Then
                        .scrlX.Value = CurX
                        .scrlY.Value = CurY
                    End If
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' On the Directions tab, calls DrawDirections for every tile in TileView, with both bounds
    ''' inclusive, and skips points that IsValidMapPoint rejects.
    ''' </summary>
    Sub drawDirOutline()
        Dim x As Integer, y As Integer

        If frmMap.tabLayers.SelectedIndex = MapLayer.Directions Then
            For x = TileView.left To TileView.right
                For y = TileView.top To TileView.bottom

                    If Not IsValidMapPoint(x, y) Then
                    Else
                        DrawDirections(x, y)
                    End If

                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Previews the current brush on the cursor tile. It returns early unless the map editor is
    ''' open, the player's access level is 4, the Directions tab is not selected and the cursor tile
    ''' is valid. Tile coordinates become pixels by multiplying by 32 before ConvertMapX and
    ''' ConvertMapY, so CurX 5 becomes 160 before conversion.
    ''' </summary>
    Sub DrawTileOutline()
        Dim attr As Byte
        Dim tempTile As Integer

        If InMapEditor = False Then Exit Sub
        If GetPlayerAccess(MyIndex) <> 4 Then Exit Sub
        If frmMap.tabLayers.SelectedIndex = MapLayer.Directions Then Exit Sub
        If Not IsValidMapPoint(CurX, CurY) Then Exit Sub

        Dim drawX As Integer = ConvertMapX(CurX * 32)
        Dim drawY As Integer = ConvertMapY(CurY * 32)

        With frmMap
            If .tabLayers.SelectedIndex = MapLayer.Attributes Then
                tempTile = MapEditorData.Data1

                ' The first checked option in this chain wins; if none is checked, attr keeps its
                ' default 0, and that value is passed to DrawAttribute.
                If .optBlocked.Checked Then
                    attr = TileType.Blocked
                ElseIf .optWarp.Checked Then
                    attr = TileType.Warp
                ElseIf .optItem.Checked Then
                    attr = TileType.Item
                ElseIf .optNPCAvoid.Checked Then
                    attr = TileType.NPCAvoid
                ElseIf .optKey.Checked Then
                    attr = TileType.Key
                ElseIf .optKeyOpen.Checked Then
                    attr = TileType.KeyOpen
                ElseIf .optResource.Checked Then
                    attr = TileType.ResourceTile
                ElseIf frmMap.optCondition.Checked Then
                    attr = TileType.Condition
                ElseIf frmMap.optNPCSpawn.Checked Then
                    attr = TileType.NPCSpawn
                ElseIf frmMap.optShop.Checked Then
                    attr = TileType.Shop
                ElseIf frmMap.optBank.Checked Then
                    attr = TileType.Bank
                ElseIf frmMap.optHeal.Checked Then
                    attr = TileType.Heal
                ElseIf frmMap.optTrap.Checked Then
                    attr = TileType.Trap
                ElseIf frmMap.optSlide.Checked Then
                    attr = TileType.Slide
                ElseIf frmMap.optEnvinroment.Checked Then
                    attr = TileType.Environment
                ElseIf frmMap.optLight.Checked Then
                    attr = TileType.Light
                ElseIf frmMap.optSound.Checked Then
                    attr = TileType.Sound
                ElseIf frmMap.optRestriction.Checked Then
                    attr = TileType.Restrict
                ElseIf frmMap.optDialogue.Checked Then
                    attr = TileType.Dialogue
                ElseIf frmMap.optOX.Checked Then
                    attr = TileType.OX
                ElseIf frmMap.optPvPFree.Checked Then
                    attr = TileType.PvPFree
                End If

                DrawAttribute(New Vector2(ConvertMapX(CurX * 32), ConvertMapY(CurY * 32)), attr)

            ' Terrain brushes draw a translucent square (alpha 70) with a letter offset 12 and 8
            ' pixels into the 32-pixel tile: a yellow "T" for topography or a light cyan "W" for
            ' water. With neither option checked, nothing is drawn.
            ElseIf .tabLayers.SelectedIndex = MapLayer.Terrain Then
                If frmMap.optTopo.Checked Then
                    RenderTexture(Tex_White, drawX, drawY, 0, 0, 32, 32, 32, 32, ColorRGBA(255, 255, 0, 70), GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte("T", dfColor, drawX + 12, drawY + 8, Len("T"), GameWindow, False, 1, 0, 0, 1.0F)
                ElseIf frmMap.optWater.Checked Then
                    RenderTexture(Tex_White, drawX, drawY, 0, 0, 32, 32, 32, 32, ColorRGBA(150, 255, 255, 70), GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte("W", dfColor, drawX + 12, drawY + 8, Len("W"), GameWindow, False, 1, 0, 0, 1.0F)
                End If
            End If
        End With
    End Sub

End Module
