' Event handlers for the quest editor form, where most controls write their value straight into
' the Quest entry at EditorIndex. Per-task fields are keyed by scrlTotalTasks.Value, so that
' scroll bar must point at the right task before any other task control is edited. Labels are
' refreshed from lookup arrays such as Npc, Resource, Item, Spell, Classes and AdminInfo. The
' start and end dialogs share txtQuote and numSprite; optDialog or optDialog2 decides which slot
' is read and written, and cmbLanguage picks the language index. Most handlers do not check
' EditorIndex, so a valid quest must already be selected when they fire.
Option Explicit On

Imports ORPGClient.modGameEditors
Imports ORPGClient.modGameLogic
Imports DarkStory.modText

Partial Public Class frmQuest
    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ' Every click re-runs QuestEditorInit, including a click on the entry that is already
        ' selected.
        QuestEditorInit()
    End Sub

    Private Sub cmdSSave_Click(sender As Object, e As EventArgs) Handles cmdSSave.Click
        ' The three buttons differ only in the two Boolean flags passed with editor code 7:
        ' cmdSSave passes True/False, cmdSave passes True/True and cmdCancel passes False/False.
        SaveEditorData(7, True, False)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        SaveEditorData(7, False, False)
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(7, True, True)
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        ' Stops when EditorIndex is outside the range NotValid accepts for MAX_QUESTS, so
        ' ClearQuest only gets an index it can use.
        If NotValid(EditorIndex, MAX_QUESTS) Then Exit Sub

        ClearQuest(EditorIndex)

        ' The delete path ends with the same QuestEditorInit call that a list click makes.
        QuestEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Try
            ' EditorIndex 0 means no quest is selected; returning here avoids writing Quest(0) and
            ' calling RemoveAt(-1).
            If EditorIndex = 0 Then Return
            Dim Temppoint As Integer
            ' Removing the selected item clears the ListBox selection, so the position is saved
            ' and restored once the rebuilt item is back in place.
            Temppoint = lstIndex.SelectedIndex
            Quest(EditorIndex).Name = Trim(txtName.Text)
            ' List positions are one below quest numbers. For example, quest 3 sits at position 2
            ' and is rebuilt as "3: " plus GetQuestEditorName(3) plus the trimmed name.
            lstIndex.Items.RemoveAt(EditorIndex - 1)
            lstIndex.Items.Insert(EditorIndex - 1, $"{EditorIndex}: {GetQuestEditorName(EditorIndex)}{Quest(EditorIndex).Name}")
            lstIndex.SelectedIndex = Temppoint
        Catch ex As Exception
            ' Failures such as a position beyond the list's item count go to GetExceptionInfo
            ' instead of leaving the handler.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub txtQuestLog_TextChanged(sender As Object, e As EventArgs) Handles txtQuestLog.TextChanged
        ' The log is trimmed before it is stored, as the name is; the per-task log is stored
        ' untrimmed.
        Quest(EditorIndex).QuestLog = Trim(txtQuestLog.Text)
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Dim i As Integer
        Dim Text As String
        Dim tempIndex As Integer

        ' An empty list gives -1 here, so the loop body never runs.
        tempIndex = lstIndex.Items.Count - 1

        ' An empty search box leaves the current selection as it is.
        If Len(txtSearch.Text) > 0 Then
            For i = 0 To tempIndex
                Text = CType(lstIndex.Items.Item(i), String)
                ' The match is a case-insensitive substring test where InStr's nonzero position
                ' counts as True. The first match wins, so "wol" selects "3: Wolf" ahead of any
                ' later entry.
                If InStr(Text.ToLower, txtSearch.Text.ToLower) Then
                    lstIndex.SelectedItem = Text
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub scrlTotalTasks_Scroll(sender As Object, e As EventArgs) Handles scrlTotalTasks.Scroll,
        scrlTotalTasks.ValueChanged
        ' Under Mono the designer's Minimum/Value fire this before the task types are in the list.
        If NotValid(EditorIndex, 255) Or cmbQuestType.Items.Count = 0 Then Exit Sub
        lblSelected.Text = $"Selected Task: {scrlTotalTasks.Value}"
        ' A task's order value doubles as the combo index. Setting a different index also fires
        ' cmbQuestType_SelectedIndexChanged, which writes order back and calls LoadTask, so
        ' LoadTask can run twice per scroll.
        cmbQuestType.SelectedIndex = Quest(EditorIndex).Task(scrlTotalTasks.Value).order
        LoadTask(EditorIndex, scrlTotalTasks.Value)
    End Sub

    Private Sub chkEnd_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnd.CheckedChanged
        ' Like every per-task handler, this writes to the task chosen by scrlTotalTasks, not
        ' necessarily the one last shown.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).QuestEnd = chkEnd.Checked
    End Sub

    Private Sub scrlNPC_Scroll(sender As Object, e As EventArgs) Handles scrlNPC.Scroll, scrlNPC.ValueChanged
        If scrlNPC.Value > 0 Then
            ' Values above 500 exit before the label and the stored NPC are touched.
            If scrlNPC.Value > 500 Then Exit Sub
            lblNPC.Text = $"NPC: {scrlNPC.Value} - {Trim(Npc(scrlNPC.Value).Name)}"
        Else
            lblNPC.Text = "NPC: None"
        End If
        ' A stored 0 corresponds to the "NPC: None" label.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).NPC = scrlNPC.Value
    End Sub

    Private Sub scrlMap_Scroll(sender As Object, e As EventArgs) Handles scrlMap.Scroll, scrlMap.ValueChanged
        If scrlMap.Value > 0 Then
            ' AdminInfo.Map is indexed directly by map number.
            lblMap.Text = "Map #" & scrlMap.Value & " " & AdminInfo.Map(scrlMap.Value)
        Else
            lblMap.Text = "Map: None"
        End If
        ' A stored 0 corresponds to the "Map: None" label.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Map = scrlMap.Value
    End Sub

    Private Sub scrlResource_Scroll(sender As Object, e As EventArgs) Handles scrlResource.Scroll,
        scrlResource.ValueChanged
        If scrlResource.Value > 0 Then
            ' Resource is indexed by the scroll value with no upper check here, unlike the NPC
            ' handler.
            lblResource.Text = $"Resource: {scrlResource.Value} - {Trim(Resource(scrlResource.Value).Name)}"
        Else
            lblResource.Text = "Resource: None"
        End If
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Resource = scrlResource.Value
    End Sub

    Private Sub scrlAmount_Scroll(sender As Object, e As EventArgs) Handles scrlAmount.ValueChanged
        lblAmount.Text = $"Value: {scrlAmount.Value}"
        ' Only ValueChanged is handled, so the label and the stored amount move together.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Amount = scrlAmount.Value
    End Sub

    Private Sub txtTaskLog_TextChanged(sender As Object, e As EventArgs) Handles txtTaskLog.TextChanged
        ' The text is stored exactly as typed, without Trim.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).TaskLog = txtTaskLog.Text
    End Sub

    Private Sub cmdItemRew_Click(sender As Object, e As EventArgs) Handles cmdItemRew.Click
        Dim i As Long

        i = lstItemRew.SelectedIndex
        ' Position 0 is skipped and -1 (no selection) exits too, so SelectedIndex maps directly
        ' onto Item slots 1 and up.
        If i <= 0 Then Exit Sub

        ' The combo index is used as the item number; it must be 1 to 2000 and name an existing
        ' item.
        If cmbItemRew.SelectedIndex < 1 Or cmbItemRew.SelectedIndex > 2000 Then Exit Sub
        If Item(cmbItemRew.SelectedIndex).Name = vbNullString Then Exit Sub

        With Quest(EditorIndex).Item(i)
            .Item = cmbItemRew.SelectedIndex
            ' Convert.ToUInt16 throws if the numeric value is negative or above 65535.
            .Value = Convert.ToUInt16(numItemRewValue.Value)
            .Task = scrlTaskNum.Value
            ' Type is stored one above the combo index; lstItemRew_SelectedIndexChanged subtracts
            ' 1 when it loads the reward back.
            .Type = cmbTaskType.SelectedIndex + 1
            .Classes = cmbTaskClass.SelectedIndex
        End With

        UpdateQuestItems()
    End Sub

    Private Sub cmdItemRewRemove_Click(sender As Object, e As EventArgs) Handles cmdItemRewRemove.Click
        Dim i As Long

        i = lstItemRew.SelectedIndex
        If i <= 0 Then Exit Sub
        ' Removal resets the slot to Item 0, Value 1, Task 0, Type 0. Reloading that slot sets
        ' cmbTaskType to index -1, which means no selection.
        Quest(EditorIndex).Item(i).Item = 0
        Quest(EditorIndex).Item(i).Value = 1
        Quest(EditorIndex).Item(i).Task = 0
        Quest(EditorIndex).Item(i).Type = 0
        UpdateQuestItems()
    End Sub

    Private Sub scrlTaskNum_Scroll(sender As Object, e As EventArgs) Handles scrlTaskNum.Scroll,
        scrlTaskNum.ValueChanged
        ' Both branches give the same text for 0, because the scroll bar holds no negative value
        ' here.
        If scrlTaskNum.Value > 0 Then
            lblTaskNum.Text = "Task Num: " & scrlTaskNum.Value
        Else
            lblTaskNum.Text = "Task Num: 0"
        End If
    End Sub

    Private Sub scrlspell_Scroll(sender As Object, e As EventArgs) Handles scrlSpell.ValueChanged
        ' The reward slot is chosen by cmbSpellRewardMod; changing that combo reads the slot back
        ' into this scroll bar.
        lblSpell.Text = "Reward Spell: " & Spell(scrlSpell.Value).Name
        Quest(EditorIndex).Task(scrlTotalTasks.Value).SpellReward(cmbSpellRewardMod.SelectedIndex) = scrlSpell.Value
    End Sub

    Private Sub scrlExp_Scroll(sender As Object, e As EventArgs) Handles scrlExp.ValueChanged
        Dim amount As String
        Dim i As Integer

        ' The experience preview uses the experience table entry one level above RequiredLevel.
        i = Quest(EditorIndex).RequiredLevel + 1

        If i > MAX_LEVELS Then
            amount = "0"
        Else
            ' For example, with RequiredLevel 9, AdminInfo.Level(10) = 2000 and the scroll at 25,
            ' the label shows 500. CLng rounds any fractional result.
            amount = CStr(CLng((AdminInfo.Level(i) * (scrlExp.Value) / 100)))
        End If

        lblExp.Text = "Reward EXP: " & amount & " (" & scrlExp.Value & "%)"
        ' The stored value is the percentage, not the computed amount; it is written even when the
        ' preview shows 0.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).RewardEXP = scrlExp.Value
    End Sub

    Private Sub cmdReqClass_Click(sender As Object, e As EventArgs) Handles cmdReqClass.Click
        Dim i As Long

        i = lstReqClass.SelectedIndex
        ' Slot 0 and no selection are rejected, as in the item reward list.
        If i <= 0 Then Exit Sub

        ' The class must be 1 to Max_Classes and have a non-blank name before it is stored.
        If scrlReqClass.Value < 1 Or scrlReqClass.Value > Max_Classes Then Exit Sub
        If Trim(Classes(scrlReqClass.Value).Name) = vbNullString Then Exit Sub

        Quest(EditorIndex).RequiredClass(i) = scrlReqClass.Value
        UpdateQuestClass()
    End Sub

    Private Sub cmdReqClassRemove_Click(sender As Object, e As EventArgs) Handles cmdReqClassRemove.Click
        Dim i As Long

        i = lstReqClass.SelectedIndex
        If i <= 0 Then Exit Sub
        ' A stored 0 clears the requirement in that slot.
        Quest(EditorIndex).RequiredClass(i) = 0
        UpdateQuestClass()
    End Sub

    Private Sub scrlReqClass_Scroll(sender As Object, e As EventArgs) Handles scrlReqClass.ValueChanged
        ' Values beyond Max_Classes leave the label unchanged, which keeps Classes in range.
        If scrlReqClass.Value > Max_Classes Then Exit Sub
        If scrlReqClass.Value > 0 Then
            lblReqClass.Text = "Quest Req: " & Classes(scrlReqClass.Value).Name
        Else
            lblReqClass.Text = "Quest Req: None"
        End If
    End Sub

    Private Sub scrlReqLevel_Scroll(sender As Object, e As EventArgs) Handles scrlReqLevel.Scroll, scrlReqLevel.ValueChanged
        lblReqLevel.Text = "Quest Level: " & scrlReqLevel.Value
        ' The expected experience shown by scrlExp depends on this value, but that label only
        ' refreshes when scrlExp itself changes.
        Quest(EditorIndex).RequiredLevel = scrlReqLevel.Value
    End Sub

    Private Sub scrlReqQuest_Scroll(sender As Object, e As EventArgs) Handles scrlReqQuest.Scroll,
        scrlReqQuest.ValueChanged
        ' Values above 255 exit before Quest is indexed or anything is stored. A value of 0 shows
        ' Quest(0)'s name.
        If scrlReqQuest.Value > 255 Then Exit Sub
        lblReqQuest.Text = "Quest Level: #" & scrlReqQuest.Value & " " & Quest(scrlReqQuest.Value).Name
        Quest(EditorIndex).RequiredQuest = scrlReqQuest.Value
    End Sub

    Private Sub numItemRewValue_ValueChanged(sender As Object, e As EventArgs) _
        Handles numItemRewValue.ValueChanged
        ' This only refreshes the label; the amount is stored when cmdItemRew is clicked.
        If cmbItemRew.SelectedIndex > 0 Then _
            lblItemRew.Text =
                "Reward: #" & cmbItemRew.SelectedIndex & " " & Item(cmbItemRew.SelectedIndex).Name & " (" &
                numItemRewValue.Value & ")"
    End Sub

    Private Sub cmbQuestType_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbQuestType.SelectedIndexChanged
        ' The order is stored before LoadTask runs, so LoadTask sees the new task type.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).order = cmbQuestType.SelectedIndex
        LoadTask(EditorIndex, scrlTotalTasks.Value)
    End Sub

    Private Sub chkRepeat_CheckedChanged(sender As Object, e As EventArgs) Handles chkRepeat.CheckedChanged
        Quest(EditorIndex).Repeat = chkRepeat.Checked
    End Sub

    Private Sub numTaskImage_ValueChanged(sender As Object, e As EventArgs) Handles numTaskImage.ValueChanged,
        numTaskImage.TextChanged
        ' Handling TextChanged as well stores typed digits before the control commits them, then
        ' the preview is redrawn.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Image = Convert.ToUInt16(numTaskImage.Value)
        DrawEditor_QuestBox()
    End Sub

    Private Sub txtTaskVector_TextChanged(sender As Object, e As EventArgs) Handles txtTaskVector.TextChanged
        ' StringToVectorXY turns the typed text into the vector used by the preview box.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).ImageVec = StringToVectorXY(txtTaskVector.Text)
        DrawEditor_QuestBox()
    End Sub

    Private Sub chkAutoComplete_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoComplete.CheckedChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).AutoComplete = chkAutoComplete.Checked
    End Sub

    Private Sub cmbOwner_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOwner.SelectedIndexChanged
        Quest(EditorIndex).Owner = cmbOwner.SelectedIndex
    End Sub

    Private Sub optDialog_CheckedChanged(sender As Object, e As EventArgs) Handles optDialog.CheckedChanged
        ' Nothing is loaded unless InGame is set.
        If Not InGame Then Exit Sub
        If optDialog.Checked Then
            ' Only the start dialog skips task 0; the end dialog has no such check.
            If scrlTotalTasks.Value = 0 Then Exit Sub
            ' Start data lives in Sprite(0)/StartQuote and end data in Sprite(1)/EndQuote. Setting
            ' numSprite and txtQuote fires their handlers, which write the same values back into
            ' the slot of the now-checked option.
            numSprite.Value = Quest(EditorIndex).Task(scrlTotalTasks.Value).Sprite(0)
            txtQuote.Text = Quest(EditorIndex).Task(scrlTotalTasks.Value).StartQuote(cmbLanguage.SelectedIndex)
            DrawEditor_QuestBox()
        End If
    End Sub

    Private Sub optDialog2_CheckedChanged(sender As Object, e As EventArgs) Handles optDialog2.CheckedChanged
        If Not InGame Then Exit Sub
        If optDialog2.Checked Then
            numSprite.Value = Quest(EditorIndex).Task(scrlTotalTasks.Value).Sprite(1)
            txtQuote.Text = Quest(EditorIndex).Task(scrlTotalTasks.Value).EndQuote(cmbLanguage.SelectedIndex)
            DrawEditor_QuestBox()
        End If
    End Sub

    Private Sub cmbSpellUse_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbSpellUse.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).SpellUse = cmbSpellUse.SelectedIndex
    End Sub

    Private Sub cmbPartyQuest_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbPartyQuest.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).PartyQuest = cmbPartyQuest.SelectedIndex
    End Sub

    Private Sub cmbElementReward_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbElementReward.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).ElementReward = cmbElementReward.SelectedIndex
    End Sub

    Private Sub cmbSpellRewardMod_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbSpellRewardMod.SelectedIndexChanged
        ' Setting the scroll bar fires scrlspell_Scroll, which refreshes the label and writes the
        ' value back to the same slot.
        scrlSpell.Value = Quest(EditorIndex).Task(scrlTotalTasks.Value).SpellReward(cmbSpellRewardMod.SelectedIndex)
    End Sub

    Private Sub cmbRecipeReward_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbRecipeReward.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).RewardRecipe = cmbRecipeReward.SelectedIndex
    End Sub

    Private Sub cmbRecipe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRecipe.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Recipe = cmbRecipe.SelectedIndex
    End Sub

    Private Sub rdbLevel_CheckedChanged(sender As Object, e As EventArgs) Handles rdbLevel.CheckedChanged
        If rdbLevel.Checked Then updateQuestList(True)
        ' When the refreshed list has no selection, adding 1 moves -1 to 0 and selects the first
        ' entry. That fires updateQuestList(False) through cmbQuestList's handler. This only
        ' happens while Editor is 7.
        If Editor = 7 And cmbQuestList.SelectedIndex < 0 Then cmbQuestList.SelectedIndex += 1
    End Sub

    Private Sub rdbClass_CheckedChanged(sender As Object, e As EventArgs) Handles rdbClass.CheckedChanged
        If rdbClass.Checked Then updateQuestList(True)
        If Editor = 7 And cmbQuestList.SelectedIndex < 0 Then cmbQuestList.SelectedIndex += 1
    End Sub

    Private Sub cmbQuestList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbQuestList.SelectedIndexChanged
        updateQuestList(False)
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        Quest(EditorIndex).Type = cmbType.SelectedIndex
    End Sub

    Private Sub cmbVariable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbVariable.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).RewardVariable = cmbVariable.SelectedIndex
    End Sub

    Private Sub numCalaveraReward_ValueChanged(sender As Object, e As EventArgs) _
        Handles numCalaveraReward.ValueChanged,
        numCalaveraReward.TextChanged
        ' The reward is stored as a 64-bit integer; TextChanged is handled too, so typed values
        ' are stored before the control commits them.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).RewardCalavera = Convert.ToInt64(numCalaveraReward.Value)
    End Sub

    Private Sub cmbTutorial_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cmbTutorial.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Tutorial = cmbTutorial.SelectedIndex
    End Sub

    Private Sub cmbLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLanguage.SelectedIndexChanged
        ' The language index is shared by the quote text and the story text.
        If NotValid(EditorIndex, 255) Then Exit Sub

        If optDialog.Checked Then

            txtQuote.Text = Quest(EditorIndex).Task(scrlTotalTasks.Value).StartQuote(cmbLanguage.SelectedIndex)
        ElseIf optDialog2.Checked Then

            txtQuote.Text = Quest(EditorIndex).Task(scrlTotalTasks.Value).EndQuote(cmbLanguage.SelectedIndex)
        End If

        ' The story is reloaded for the chosen language whichever dialog option is checked.
        txtStory.Text = Quest(EditorIndex).Story(cmbLanguage.SelectedIndex)
    End Sub

    Private Sub txtQuote_TextChanged(sender As Object, e As EventArgs) Handles txtQuote.TextChanged
        ' When neither option is checked, the text is not stored, but the counter below still
        ' updates.
        If optDialog.Checked Then

            Quest(EditorIndex).Task(scrlTotalTasks.Value).StartQuote(cmbLanguage.SelectedIndex) = txtQuote.Text
        ElseIf optDialog2.Checked Then

            Quest(EditorIndex).Task(scrlTotalTasks.Value).EndQuote(cmbLanguage.SelectedIndex) = txtQuote.Text
        End If

        ' The label shows the current length next to the 110-170 character range.
        lblQuoteCount.Text = $"{txtQuote.Text.Length} Char(110-170)"
    End Sub

    Private Sub numSprite_ValueChanged(sender As Object, e As EventArgs) Handles numSprite.ValueChanged
        If optDialog.Checked Then
            Quest(EditorIndex).Task(scrlTotalTasks.Value).Sprite(0) = Convert.ToUInt16(numSprite.Value)
        ElseIf optDialog2.Checked Then
            Quest(EditorIndex).Task(scrlTotalTasks.Value).Sprite(1) = Convert.ToUInt16(numSprite.Value)
        End If

        DrawEditor_QuestBox()
    End Sub

    Private Sub btnCreateTextFile_Click(sender As Object, e As EventArgs) Handles btnCreateTextFile.Click
        Dim Row As Integer
        Dim Text As String
        Dim i As Integer

        ' The scan covers quests 1 to 255 and tasks 1 to 10. Each task with a tutorial adds one
        ' "Name-Tutorial" line, and no matches shows an empty message box.
        Text = New String(CStr(""))

        For i = 1 To 255
            For Row = 1 To 10
                If Quest(i).Task(Row).Tutorial > 0 Then
                    Text = Text & String.Format("{0}-{1}{2}", Quest(i).Name, Quest(i).Task(Row).Tutorial, vbCrLf)
                End If
            Next
        Next

        MsgBox($"{Text}")
    End Sub

    Private Sub chkCompleteQuest_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkCompleteQuest.CheckedChanged
        Quest(EditorIndex).RequiredCompleteQuest = chkCompleteQuest.Checked
    End Sub

    Private Sub chkStatus_CheckedChanged(sender As Object, e As EventArgs) Handles chkStatus.CheckedChanged
        Quest(EditorIndex).Status = chkStatus.Checked
    End Sub

    Private Sub txtStory_TextChanged(sender As Object, e As EventArgs) Handles txtStory.TextChanged
        ' The story text is stored under the language selected at the time of typing.
        Quest(EditorIndex).Story(cmbLanguage.SelectedIndex) = txtStory.Text
    End Sub

    Private Sub cmbItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItem.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Item = cmbItem.SelectedIndex
    End Sub

    Private Sub txtNameES_TextChanged(sender As Object, e As EventArgs) Handles txtNameES.TextChanged
        Quest(EditorIndex).ESName = txtNameES.Text
    End Sub

    Private Sub lstItemRew_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstItemRew.SelectedIndexChanged
        Dim i As Integer
        i = lstItemRew.SelectedIndex
        ' Same slot rule as the add and remove buttons: position 0 and no selection are skipped.
        If i <= 0 Then Exit Sub

        With Quest(EditorIndex).Item(i)
            cmbItemRew.SelectedIndex = .Item
            numItemRewValue.Value = .Value
            scrlTaskNum.Value = .Task
            ' Subtracts the 1 that cmdItemRew adds when it stores Type.
            cmbTaskType.SelectedIndex = .Type - 1
            cmbTaskClass.SelectedIndex = .Classes
        End With
    End Sub

    Private Sub cmbAwardReward_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAwardReward.SelectedIndexChanged
        ' Int slots 1, 2 and 3 of a task hold the award, the condition and the animation, set by
        ' this handler and the two that follow.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Int(1) = cmbAwardReward.SelectedIndex
    End Sub

    Private Sub cmbCondition_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCondition.SelectedIndexChanged
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Int(2) = cmbCondition.SelectedIndex
    End Sub

    Private Sub cmbPromotion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPromotion.SelectedIndexChanged
        Quest(EditorIndex).Promotion = cmbPromotion.SelectedIndex
    End Sub

    Private Sub CmbStartQuestAtEnd_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbQuestAtEnd.SelectedIndexChanged
        Quest(EditorIndex).QuestAtEnd = cmbQuestAtEnd.SelectedIndex
    End Sub

    Private Sub chkSecretQuest_CheckedChanged(sender As Object, e As EventArgs) Handles chkSecretQuest.CheckedChanged
        ' Bool slot 0 of the quest carries the secret flag.
        Quest(EditorIndex).Bool(0) = chkSecretQuest.Checked
    End Sub

    Private Sub scrlAnimation_Scroll(sender As Object, e As EventArgs) Handles scrlAnimation.ValueChanged,
        scrlAnimation.Scroll
        ' Values above 255 exit before Animation is indexed or the task is changed.
        If scrlAnimation.Value > 255 Then Exit Sub
        lblAnimation.Text = $"Animation: #{scrlAnimation.Value} {Animation(scrlAnimation.Value).Name}"
        Quest(EditorIndex).Task(scrlTotalTasks.Value).Int(3) = scrlAnimation.Value
    End Sub

    Private Sub scrlMapWarp_Scroll(sender As Object, e As EventArgs) Handles scrlMapWarp.ValueChanged
        ' The map number is stored before the label reads AdminInfo.Map, so it is saved even if
        ' that lookup fails.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).reward.warp.mapNum = scrlMapWarp.Value
        lblWarpMap.Text = $"#{scrlMapWarp.Value} {AdminInfo.Map(scrlMapWarp.Value)}"
    End Sub

    Private Sub txtMapWarpPosition_TextChanged(sender As Object, e As EventArgs) Handles txtMapWarpPosition.TextChanged
        ' The warp position is parsed with the same StringToVectorXY routine as the task image
        ' vector.
        Quest(EditorIndex).Task(scrlTotalTasks.Value).reward.warp.position = StringToVectorXY(txtMapWarpPosition.Text)
    End Sub
End Class
