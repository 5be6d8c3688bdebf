' Loads records from the shared game data arrays into their editor forms, and edits the script
' lines of the condition being edited. Each editor init does nothing unless its form is visible.
' When it is, it turns the list box selection into the 1-based EditorIndex that the other routines
' here also read, copies the record's fields into the form's controls, and sets that record's
' _Changed flag. The condition line routines read and write Condition(EditorIndex).Line at
' ConditionSelectedLine, then call ClearLines to rebuild the line list view from the data.
Option Explicit On

Imports System.IO
Partial Module modGameEditors


    ''' <summary>
    ''' Leaves map editing mode: clears the InMapEditor flag, hides the map and map settings forms
    ''' and resets the attribute dialogue to "Blocked". It does nothing when the map editor is not
    ''' active.
    ''' </summary>
    Public Sub CheckMapEditor()
        If InMapEditor Then
            InMapEditor = False
            frmMap.Visible = False

            If frmMap_Settings.Visible Then frmMap_Settings.Visible = False
            Call ClearAttributeDialogue("Blocked")
        End If
    End Sub

    Public Sub CraftingEditorInit()
        If frmEditor_Crafting.Visible Then
            ' SelectedIndex is 0-based while the data arrays are read from 1 here, so list row 0
            ' edits record 1; with no selection (-1) EditorIndex becomes 0.
            EditorIndex = frmEditor_Crafting.lstIndex.SelectedIndex + 1

            With frmEditor_Crafting
                .txtName.Text = Trim(Crafting(EditorIndex).Name)
                .txtDesc.Text = Crafting(EditorIndex).Desc
                ' The sub-entry scroll is capped at 3 and put back to its first position each time
                ' a record is loaded, whatever was shown before.
                .scrlCrafting.Maximum = 3
                .scrlCrafting.Value = 1
                .cmbItemReward.SelectedIndex = Crafting(EditorIndex).Reward
                .scrlRewardVal.Value = Crafting(EditorIndex).RewardVal
            End With

            ' The record is flagged as changed as soon as it is opened, whether or not the user
            ' edits anything.
            Crafting_Changed(EditorIndex) = True
        End If
    End Sub

    Public Sub MapTopoEditorInit()
        If frmEditor_MapTopo.Visible Then
            EditorIndex = frmEditor_MapTopo.lstIndex.SelectedIndex + 1

            With frmEditor_MapTopo
                .txtName.Text = Trim(MapTopo(EditorIndex).Name)
                .scrlMapTopo.Maximum = 10
                .scrlMapTopo.Value = 1
                .scrlMapTopoDept.Value = MapTopo(EditorIndex).Depth
                ' These three per-slot values are indexed by the scroll value just set to 1, so
                ' slot 1 is always what is shown after loading.
                .cmbItem.SelectedIndex = MapTopo(EditorIndex).Item(.scrlMapTopo.Value)
                .scrlMapTopoItemVal.Value = MapTopo(EditorIndex).ItemVal(.scrlMapTopo.Value)
                .scrlMapTopoLuck.Value = MapTopo(EditorIndex).Luck(.scrlMapTopo.Value)
            End With

            MapTopo_Changed(EditorIndex) = True
        End If
    End Sub

    Public Sub GUIEditorInit()
        Dim TexturePath As String
        Dim di As DirectoryInfo
        Dim rfi As FileInfo
        Dim dira() As FileInfo

        ' Sound files are listed before the visibility check, so the folder is read on every call.
        TexturePath = Application.StartupPath & "\data files\sound\"
        di = New DirectoryInfo(TexturePath)
        dira = di.GetFiles("*.*")

        If frmEditor_UI.Visible Then
            EditorIndex = frmEditor_UI.lstIndex.SelectedIndex + 1

            With frmEditor_UI
                .lstSound.Items.Clear()
                ' "None" takes list position 0, so each sound file sits one place after its
                ' position in the file array.
                .lstSound.Items.Add("None")

                For Each rfi In dira
                    .lstSound.Items.Add(rfi.Name)
                Next

                .txtName.Text = Trim(GUIWindow(EditorIndex).Name)
                .scrlGUISprite.Value = GUIWindow(EditorIndex).pic
                .txtGUIWidth.Text = GUIWindow(EditorIndex).Width
                .txtGUIHeight.Text = GUIWindow(EditorIndex).Height
                .txtMax.Text = GUIWindow(EditorIndex).Max
                .numUIX.Value = GUIWindow(EditorIndex).X2
                .numUIY.Value = GUIWindow(EditorIndex).Y2
                .chkGUIVisible.Checked = GUIWindow(EditorIndex).IsVisible
                .chkDrag.Checked = GUIWindow(EditorIndex).Drag
                .chkEscape.Checked = GUIWindow(EditorIndex).Escape
                .cmbUIName.SelectedIndex = GUIWindow(EditorIndex).UIName
                .chkPress.Checked = GUIWindow(EditorIndex).Press
                .chkZoom.Checked = GUIWindow(EditorIndex).Zoom
                .cmbZoomResolution.SelectedIndex = GUIWindow(EditorIndex).zoomResolution
                .chkUP.Checked = GUIWindow(EditorIndex).Up
                .numCloseX.Value = GUIWindow(EditorIndex).CloseX
                .numCloseY.Value = GUIWindow(EditorIndex).CloseY
                .cmbScreenPosition.SelectedIndex = GUIWindow(EditorIndex).ScreenPosition
                .cmbDefaultScreenPosition.SelectedIndex = GUIWindow(EditorIndex).defaultScreenPosition
                .numDefaultX.Value = GUIWindow(EditorIndex).defaultX
                .numDefaultY.Value = GUIWindow(EditorIndex).defaultY
                .scrlUI.Value = GUIWindow(EditorIndex).Type
                ' Setting the value to 2 and then to 1 makes sure the value really changes.
                ' Without this, a scroll already at 1 would not raise its ValueChanged event, and
                ' the button slot 1 fields would not reload.
                .scrlButtons.Maximum = 50
                .scrlButtons.Value = 2
                .scrlButtons.Value = 1

                ' The size labels show the texture's real pixel size only when a picture is set
                ' and its texture is loaded. If pic is above 0 but the texture is Nothing, the
                ' labels keep their earlier text.
                If GUIWindow(EditorIndex).pic > 0 Then
                    If Not IsNothing(Tex_UI(GUIWindow(EditorIndex).pic).graphic.texture) Then
                        .lblGUIWidth.Text = "Width (" & Tex_UI(GUIWindow(EditorIndex).pic).graphic.texture.Size.X & ")"
                        .lblGUIHeight.Text = "Height (" & Tex_UI(GUIWindow(EditorIndex).pic).graphic.texture.Size.Y & ")"
                    End If
                Else
                    .lblGUIWidth.Text = "Width (0)"
                    .lblGUIHeight.Text = "Height (0)"
                End If
            End With

            GUI_Changed(EditorIndex) = True
        End If
    End Sub

    Public Sub QuestEditorInit()
        Dim i As Integer

        If frmQuest.Visible Then
            EditorIndex = frmQuest.lstIndex.SelectedIndex + 1

            With frmQuest
                .txtName.Text = Trim(Quest(EditorIndex).Name)
                .txtNameES.Text = Trim(Quest(EditorIndex).ESName)
                .chkRepeat.Checked = Quest(EditorIndex).Repeat
                ' The task order is read at the current task scroll value, which is not reset
                ' here, so it follows whichever task was shown last.
                .cmbQuestType.SelectedIndex = Quest(EditorIndex).Task(.scrlTotalTasks.Value).order
                .txtQuestLog.Text = Trim(Quest(EditorIndex).QuestLog)
                .cmbOwner.SelectedIndex = Quest(EditorIndex).Owner
                .cmbType.SelectedIndex = Quest(EditorIndex).Type

                ' A stored level of 0 is raised to 1 in the quest data itself, not only in the
                ' form. For example, 0 becomes 1 and then fills the scroll.
                If Quest(EditorIndex).RequiredLevel = 0 Then
                    Quest(EditorIndex).RequiredLevel += 1
                End If

                .scrlReqLevel.Value = Quest(EditorIndex).RequiredLevel
                .scrlReqQuest.Value = Quest(EditorIndex).RequiredQuest
                .chkCompleteQuest.Checked = Quest(EditorIndex).RequiredCompleteQuest
                .chkStatus.Checked = Quest(EditorIndex).Status
                .cmbPromotion.SelectedIndex = Quest(EditorIndex).Promotion
                .cmbQuestAtEnd.SelectedIndex = Quest(EditorIndex).QuestAtEnd
                .chkSecretQuest.Checked = Quest(EditorIndex).Bool(0)
                ' The story text is read in the language selected right now. The language combo is
                ' only set back to 0 later, at the end of this routine.
                .txtStory.Text = Quest(EditorIndex).Story(.cmbLanguage.SelectedIndex)

                For i = 1 To 5
                    .scrlReqClass.Value = Quest(EditorIndex).RequiredClass(i)
                Next

                ' The label shows the EXP of the level after the required one, unless that would
                ' go past MAX_LEVELS. With MAX_LEVELS 100, level 5 shows Level(6), while level 100
                ' shows Level(100).
                If Quest(EditorIndex).RequiredLevel + 1 > MAX_LEVELS Then
                    .lblQuestLevelInfo.Text = "Required EXP: " & AdminInfo.Level(Quest(EditorIndex).RequiredLevel)
                Else
                    .lblQuestLevelInfo.Text = "Required EXP: " & AdminInfo.Level(Quest(EditorIndex).RequiredLevel + 1)
                End If

                UpdateQuestItems()
                UpdateQuestClass()

                ' If the quest list has no selection (-1), it is moved to 0 so that the first
                ' entry is selected.
                If .cmbQuestList.SelectedIndex < 0 Then .cmbQuestList.SelectedIndex += 1
                ' Loads the task fields for the task number the task scroll currently shows.
                LoadTask(EditorIndex, .scrlTotalTasks.Value)

                .cmbLanguage.SelectedIndex = 0
            End With

            Quest_Changed(EditorIndex) = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the reward list with "None" at row 0, then one row for each of the 10 reward slots.
    ''' An empty slot (Item 0) still adds "-", so row i always matches slot i. A filled slot shows
    ''' as "Value:ItemName | Task #n | task type name | To class name".
    ''' </summary>
    Public Sub UpdateQuestItems()
        frmQuest.lstItemRew.Items.Clear()
        frmQuest.lstItemRew.Items.Add("None")

        For i As Long = 1 To 10
            With Quest(EditorIndex).Item(i)
                If .Item = 0 Then
                    frmQuest.lstItemRew.Items.Add("-")
                Else
                    ' A negative class index is clamped to 0 in the stored quest data before it is
                    ' used to index Classes.
                    If .Classes < 0 Then
                        .Classes = 0
                    End If

                    frmQuest.lstItemRew.Items.Add(.Value & ":" & Trim(Item(.Item).Name) & " | Task #" & CStr(.Task) & " | " & GetQuestTaskName(.Type) & " | To " & Classes(.Classes).Name)
                End If
            End With
        Next
    End Sub

    Public Sub ProjectilEditorInit()
        If frmProjectile.Visible Then
            EditorIndex = frmProjectile.lstIndex.SelectedIndex + 1

            With frmProjectile
                .txtName.Text = Trim(Projectil(EditorIndex).Name)
                .scrlProjectilDamage.Value = Projectil(EditorIndex).Damage
                .scrlProjectilPic.Value = Projectil(EditorIndex).Pic
                .scrlProjectilRange.Value = Projectil(EditorIndex).Range
                .scrlProjectilSpeed.Value = Projectil(EditorIndex).Speed
                .cmbAnimation.SelectedIndex = Projectil(EditorIndex).Animation
                ' The Int slots hold several settings: 0 is the type, 1 the buff, 2 the shield
                ' breaker value, 3 the item and 4 the skill.
                .cmbBuff.SelectedIndex = Projectil(EditorIndex).Int(1)
                .cmbType.SelectedIndex = Projectil(EditorIndex).Int(0)
                .numShieldBreaker.Value = Projectil(EditorIndex).Int(2)
                .chkLight.Checked = Projectil(EditorIndex).Light
                .cmbItem.SelectedIndex = Projectil(EditorIndex).Int(3)
                .cmbSkill.SelectedIndex = Projectil(EditorIndex).Int(4)
            End With

            Projectil_Changed(EditorIndex) = True
        End If
    End Sub

    Public Sub MoralEditorInit()
        If frmMap_Moral.Visible Then
            EditorIndex = frmMap_Moral.lstIndex.SelectedIndex + 1

            With frmMap_Moral
                .txtName.Text = Trim(Moral(EditorIndex).name)
                ' The ranking comes from int(1), and the checkboxes come from bool slots 1 to 25.
                ' These are not assigned in index order, so match a checkbox to its slot by the
                ' index on its line. Warp and buff casting come from the separate allow fields.
                .cmbRanking.SelectedIndex = Moral(EditorIndex).int(1)
                .chkPlayerBlock.Checked = Moral(EditorIndex).bool(11)
                .chkNoManaCost.Checked = Moral(EditorIndex).bool(12)
                .chkCanDrill.Checked = Moral(EditorIndex).bool(13)
                .chkIsFestival.Checked = Moral(EditorIndex).bool(14)
                .chkLeaveIfLogOut.Checked = Moral(EditorIndex).bool(15)
                .chkCanSummon.Checked = Moral(EditorIndex).bool(16)
                .chkIsOXZone.Checked = Moral(EditorIndex).bool(17)
                .chkJail.Checked = Moral(EditorIndex).bool(18)
                .chkIsBossArena.Checked = Moral(EditorIndex).bool(19)
                .chkRespawnMap.Checked = Moral(EditorIndex).bool(20)
                .chkNoProjectileCost.Checked = Moral(EditorIndex).bool(23)
                .chkCity.Checked = Moral(EditorIndex).bool(21)
                .chkParty.Checked = Moral(EditorIndex).bool(22)
                .chkisEvent.Checked = Moral(EditorIndex).bool(10)
                .chkCanRespawn.Checked = Moral(EditorIndex).bool(8)
                .chkVitalRegen.Checked = Moral(EditorIndex).bool(9)
                .chkPartyQuest.Checked = Moral(EditorIndex).bool(7)
                .chkCanCast.Checked = Moral(EditorIndex).bool(2)
                .chkCanPK.Checked = Moral(EditorIndex).bool(1)
                .chkCanUseItem.Checked = Moral(EditorIndex).bool(3)
                .chkLoseExp.Checked = Moral(EditorIndex).bool(4)
                .chkCanPickupItem.Checked = Moral(EditorIndex).bool(6)
                .chkCanDropItem.Checked = Moral(EditorIndex).bool(5)
                .chkTrade.Checked = Moral(EditorIndex).bool(24)
                .chkDungeon.Checked = Moral(EditorIndex).bool(25)
                .chkCanWarp.Checked = Moral(EditorIndex).allow.warp
                .chkCanCastBuff.Checked = Moral(EditorIndex).allow.canCastBuff
            End With

            Moral_Changed(EditorIndex) = True
        End If
    End Sub

    Public Sub CardEditorInit()


        If frmEditor_Card.Visible Then
            EditorIndex = frmEditor_Card.lstIndex.SelectedIndex + 1

            With frmEditor_Card
                .txtName.Text = Trim(Card(EditorIndex).Name)
                .txtDesc.Text = Card(EditorIndex).Desc
                ' Each card field goes straight into its control, with the offset split into its X
                ' and Y parts.
                .scrlNpc.Value = Card(EditorIndex).Num
                .scrlCardSprite.Value = Card(EditorIndex).Sprite
                .scrlCard.Value = Card(EditorIndex).Card
                .numOffsetX.Value = Card(EditorIndex).Offset.x
                .numOffsetY.Value = Card(EditorIndex).Offset.y
                .cmbIcon.SelectedIndex = Card(EditorIndex).Icon
            End With

            Card_Changed(EditorIndex) = True
        End If
    End Sub

    Public Sub ConditionEditorInit()
        Dim i As Integer

        ' The With block wraps the visibility check, so frmEditor_Condition is referenced even
        ' when the editor is hidden.
        With frmEditor_Condition
            If .Visible Then
                EditorIndex = .lstIndex.SelectedIndex + 1

                .txtName.Text = Trim(Condition(EditorIndex).Name)

                .lstVariables.Items.Clear()
                ' Lists 100 condition variables, slots 1 to 100, each shown as "number: value".
                For i = 1 To 100
                    .lstVariables.Items.Add($"{i}: {ConditionVars(i)}")
                Next

                .numPosX.Value = Condition(EditorIndex).Sprite.MyFrame.x
                .numPosY.Value = Condition(EditorIndex).Sprite.MyFrame.y
                .numOffsetX.Value = Condition(EditorIndex).Sprite.Offset.x
                .numOffSetY.Value = Condition(EditorIndex).Sprite.Offset.y
                .numWidth.Value = Condition(EditorIndex).Sprite.Width
                .numHeight.Value = Condition(EditorIndex).Sprite.Height
                .txtMeetReq.Text = Condition(EditorIndex).MeetReq
                .numFaceset.Value = Condition(EditorIndex).Faceset
                .cmbNpc.SelectedIndex = Condition(EditorIndex).Npc
                .cmbSwitch.SelectedIndex = Condition(EditorIndex).Switch
                .chkBlocked.Checked = Condition(EditorIndex).Bool(0)

                ' Only checklist items 0 and 1 are linked to data, to ShowName and OnJoin. Any
                ' further items are left as they are.
                For i = 0 To .chkCondition.Items.Count - 1
                    Select Case i
                        Case 0
                            .chkCondition.SetItemCheckState(i, CInt([Int](Condition(EditorIndex).ShowName)))
                        Case 1
                            .chkCondition.SetItemCheckState(i, CInt([Int](Condition(EditorIndex).OnJoin)))
                    End Select
                Next

                .numTexture.Value = Condition(EditorIndex).Sprite.Pic
                .cmbTexture.SelectedIndex = Condition(EditorIndex).Sprite.Type
                .cmbMask.SelectedIndex = Condition(EditorIndex).Sprite.Mask

                ' Rebuilds the line list view for the condition just loaded.
                ClearLines()

                Condition_Changed(EditorIndex) = True
            End If
        End With
    End Sub

    Public Sub DelSelectLine()
        Dim i As Integer
        Dim x As Integer

        ' The line to delete is the one currently selected in the condition editor.
        x = ConditionSelectedLine

        With Condition(EditorIndex)
            ' Assigning Nothing clears the whole line, including its arrays. Var and VarType are
            ' then re-dimensioned to 0..5 so later code can still index them.
            Condition(EditorIndex).Line(x) = Nothing
            ReDim .Line(x).Var(5)
            ReDim .Line(x).VarType(5)

            ' Lines are only shifted when the deleted line is followed by a line in use; otherwise
            ' the slot is just left empty.
            If x < 150 Then
                If Condition(EditorIndex).Line(x + 1).Void Then
                    For i = x To 150
                        If i <> x And Condition(EditorIndex).Line(i).Void = 0 Then Exit For
                        Condition(EditorIndex).Line(i) = Condition(EditorIndex).Line(i + 1)
                    Next

                    ' Jump targets are renumbered to follow the shift. Any NextLine of x+1 or more
                    ' is lowered by one: with x = 3, a target of 5 becomes 4, while a target of 3
                    ' stays 3.
                    For i = 1 To 150
                        If Condition(EditorIndex).Line(i).NextLine > 0 Then
                            If Not Condition(EditorIndex).Line(i).NextLine < x + 1 Then Condition(EditorIndex).Line(i).NextLine -= 1
                        End If
                    Next
                End If
            End If

            ClearLines()
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the line list view of the condition at EditorIndex. Any nonzero Indx first forces
    ''' EditorIndex to 1.
    ''' </summary>
    Public Sub ClearLines(Optional Indx As Integer = 0)
        Dim i As Integer, lName As String

        If Not Indx = 0 Then EditorIndex = 1

        With frmEditor_Condition
            .lsvLines.Items.Clear()

            For i = 1 To 150
                ' Only lines with a nonzero Void are listed. Each line is keyed by its number, and
                ' numbers below 10 are padded for display, so 7 shows as "07" and 12 as "12".
                If Condition(EditorIndex).Line(i).Void Then
                    If i < 10 Then
                        lName = "0" & i
                    Else
                        lName = i
                    End If

                    .lsvLines.Items.Add(CStr(i), lName, -1)
                    ' Adds an empty second column now so the loop below can set its text by key.
                    .lsvLines.Items.Item(CStr(i)).SubItems.Add("")
                End If
            Next
        End With

        With Condition(EditorIndex)
            ' In a second pass, each listed line's second column is filled with the name from
            ' GetLineName. The line is looked up by the same key the first pass used, so both
            ' passes must use the same Void test.
            For i = 1 To 150
                If Condition(EditorIndex).Line(i).Void Then
                    lName = GetLineName(EditorIndex, i)
                    frmEditor_Condition.lsvLines.Items.Item(CStr(i)).SubItems.Item(1).Text = lName
                End If
            Next
        End With
    End Sub

    Public Sub SaveSelectLine()
        Dim i As Integer, x As Integer

        ' Writes the editor's fields into the currently selected line of the condition being
        ' edited.
        x = ConditionSelectedLine

        With Condition(EditorIndex)
            ' Void is the combo's index, so choosing the first entry (0) marks the line unused,
            ' and ClearLines then leaves it out of the list.
            .Line(x).Void = frmEditor_Condition.cmbVoid.SelectedIndex
            .Line(x).ActionType = frmEditor_Condition.cmbAction.SelectedIndex
            .Line(x).Modifier = frmEditor_Condition.cmbModifier.SelectedIndex
            .Line(x).NextLine = frmEditor_Condition.numNextLine.Value
            .Line(x).ToEntity = frmEditor_Condition.cmbToEntity.SelectedIndex
            ' Only variable slots 1 to 3 are written from the three type and value pairs; the
            ' other slots keep their values.
            i = 1
            .Line(x).VarType(i) = frmEditor_Condition.cmbVarType1.SelectedIndex
            .Line(x).Var(i) = frmEditor_Condition.txtVarValue1.Text
            i += 1
            .Line(x).VarType(i) = frmEditor_Condition.cmbVarType2.SelectedIndex
            .Line(x).Var(i) = frmEditor_Condition.txtVarValue2.Text
            i += 1
            .Line(x).VarType(i) = frmEditor_Condition.cmbVarType3.SelectedIndex
            .Line(x).Var(i) = frmEditor_Condition.txtVarValue3.Text

            ' Checklist items 0 to 4 map in order to OrCode, AndCode, ElseCode, EndCode and
            ' IsChoice.
            For i = 0 To frmEditor_Condition.chkActions.Items.Count - 1
                Select Case i
                    Case 0
                        .Line(x).OrCode = frmEditor_Condition.chkActions.GetItemChecked(i)
                    Case 1
                        .Line(x).AndCode = frmEditor_Condition.chkActions.GetItemChecked(i)
                    Case 2
                        .Line(x).ElseCode = frmEditor_Condition.chkActions.GetItemChecked(i)
                    Case 3
                        .Line(x).EndCode = frmEditor_Condition.chkActions.GetItemChecked(i)
                    Case 4
                        .Line(x).IsChoice = frmEditor_Condition.chkActions.GetItemChecked(i)
                End Select
            Next
        End With

        ' Refreshes the list so the saved line's new name, or its removal, shows at once.
        ClearLines()
    End Sub

End Module
