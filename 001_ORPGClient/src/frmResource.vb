''' <summary>
''' Edits one resource record in place. Each control's change handler copies its value straight into
''' Resource(EditorIndex), so the array always holds what the form shows and saving has nothing to
''' collect. Clicking the list calls ResourceEditorInit. Save and Close both hand off to
''' SaveEditorData with EDITOR_RESOURCE. Every handler returns while EditorIndex is 0, so no record
''' is written before one is chosen. Reward items are edited one slot at a time: scrlSelectItem
''' picks a slot in reward.all, and three controls read and write that slot.
''' </summary>
Public Class frmResource

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' The only difference from cmdClose_Click is the True second argument, so any change to
        ' how saving behaves belongs in SaveEditorData rather than here.
        SaveEditorData(EDITOR_RESOURCE, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(EDITOR_RESOURCE, False, False)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ' Click comes from the mouse, not from code setting SelectedIndex, so txtName_TextChanged
        ' can restore the selection without running ResourceEditorInit again.
        ResourceEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' Records are numbered from 1, and list row EditorIndex - 1 shows record EditorIndex as
        ' "n: name". For example, renaming record 5 to "  Oak " stores "Oak" and turns row 4 into
        ' "5: Oak".
        If EditorIndex = 0 Then Return
        ' The selection is saved first because removing the selected row leaves the list with no
        ' selection; it is set back once the new text is inserted at the same row.
        Dim tmpIndex As Integer = lstIndex.SelectedIndex
        ' Only the stored name is trimmed, not the text box, so typing goes on normally while the
        ' list row never shows leading or trailing spaces.
        Resource(EditorIndex).Name = Trim(txtName.Text)
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Resource(EditorIndex).Name)
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub txtMessage_TextChanged(sender As Object, e As EventArgs) Handles txtMessage.TextChanged
        If EditorIndex = 0 Then Return
        ' SuccessMessage and ESName are stored as typed, without the trimming Name gets.
        Resource(EditorIndex).SuccessMessage = txtMessage.Text
    End Sub

    Private Sub txtMessage2_TextChanged(sender As Object, e As EventArgs) Handles txtMessage2.TextChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).ESName = txtMessage2.Text
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        ' Clearing a combo sets SelectedIndex to -1 and raises this event, so the guard keeps -1
        ' out of the record. The stored number is the row position, so the combo's rows must stay
        ' in the order of the ResourceType values: the third row stores 2.
        If EditorIndex = 0 Or cmbType.SelectedIndex < 0 Then Return
        Resource(EditorIndex).ResourceType = cmbType.SelectedIndex
    End Sub

    Private Sub chkNormalAnim_CheckedChanged(sender As Object, e As EventArgs) Handles chkNormalAnim.CheckedChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).NormalAnim = chkNormalAnim.Checked
    End Sub

    Private Sub chkNormalRandom_CheckedChanged(sender As Object, e As EventArgs) Handles chkNormalRandom.CheckedChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).NormalRandom = chkNormalRandom.Checked
    End Sub

    Private Sub cmbAchievements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAchievements.SelectedIndexChanged
        If EditorIndex = 0 Or cmbAchievements.SelectedIndex < 0 Then Return
        ' Int is an array keyed by MyResourceInt members. The member picks the slot, so each
        ' control must use its own member or two controls would overwrite each other.
        Resource(EditorIndex).Int(MyResourceInt.Achievement) = cmbAchievements.SelectedIndex
    End Sub

    Private Sub numManaCost_ValueChanged(sender As Object, e As EventArgs) Handles numManaCost.ValueChanged
        If EditorIndex = 0 Then Return
        ' NumericUpDown.Value is Decimal and is converted to the slot's type on assignment.
        Resource(EditorIndex).Int(MyResourceInt.ManaCost) = numManaCost.Value
    End Sub

    Private Sub numExp_ValueChanged(sender As Object, e As EventArgs) Handles numExp.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).Int(MyResourceInt.EXP) = numExp.Value
    End Sub

    Private Sub numLevelReq_ValueChanged(sender As Object, e As EventArgs) Handles numLevelReq.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).Int(MyResourceInt.levelReq) = numLevelReq.Value
    End Sub

    Private Sub cmbLighting_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLighting.SelectedIndexChanged
        If EditorIndex = 0 Or cmbLighting.SelectedIndex < 0 Then Return
        Resource(EditorIndex).Int(MyResourceInt.lighting) = cmbLighting.SelectedIndex
    End Sub

    Private Sub cmbToolType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbToolType.SelectedIndexChanged
        If EditorIndex = 0 Or cmbToolType.SelectedIndex < 0 Then Return
        Resource(EditorIndex).toolType = cmbToolType.SelectedIndex
    End Sub

    Private Sub cmbToolRequired_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbToolRequired.SelectedIndexChanged
        If EditorIndex = 0 Or cmbToolRequired.SelectedIndex < 0 Then Return
        Resource(EditorIndex).toolRequired = cmbToolRequired.SelectedIndex
    End Sub

    Private Sub scrlHealth_ValueChanged(sender As Object, e As EventArgs) Handles scrlHealth.ValueChanged
        If EditorIndex = 0 Then Return
        ' A scroll bar raises ValueChanged at each step of a drag, so the record follows the thumb
        ' continuously rather than only on release.
        Resource(EditorIndex).Health = scrlHealth.Value
    End Sub

    Private Sub scrlRespawn_ValueChanged(sender As Object, e As EventArgs) Handles scrlRespawn.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).RespawnTime = scrlRespawn.Value
    End Sub

    Private Sub scrlAnimation_ValueChanged(sender As Object, e As EventArgs) Handles scrlAnimation.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).animation = scrlAnimation.Value
    End Sub

    Private Sub chkActiveReward_CheckedChanged(sender As Object, e As EventArgs) Handles chkActiveReward.CheckedChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).reward.active = chkActiveReward.Checked
    End Sub

    Private Sub scrlNormalPic_ValueChanged(sender As Object, e As EventArgs) Handles scrlNormalPic.ValueChanged
        If EditorIndex = 0 Then Return
        ' The picture number is stored before EditorResource_DrawSprite is called, so the redraw
        ' happens after the record has changed.
        Resource(EditorIndex).ResourceImage = scrlNormalPic.Value
        EditorResource_DrawSprite()
    End Sub

    Private Sub scrlExhaustedPic_ValueChanged(sender As Object, e As EventArgs) Handles scrlExhaustedPic.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).ExhaustedImage = scrlExhaustedPic.Value
        EditorResource_DrawSprite()
    End Sub

    Private Sub scrlSelectItem_ValueChanged(sender As Object, e As EventArgs) Handles scrlSelectItem.ValueChanged
        If EditorIndex = 0 Then Return
        ' Shows the reward slot chosen here; the three controls below edit that slot.
        With Resource(EditorIndex).reward.all(scrlSelectItem.Value)
            ' Setting these three values raises their own ValueChanged handlers. Those handlers
            ' write the same numbers back into the slot just selected, so loading changes nothing.
            ' A stored value outside a control's Minimum to Maximum makes the assignment throw
            ' ArgumentOutOfRangeException.
            scrlItemReward.Value = .id
            scrlItemVal.Value = .value
            numItemLuck.Value = .chance
        End With
    End Sub

    Private Sub scrlItemReward_ValueChanged(sender As Object, e As EventArgs) Handles scrlItemReward.ValueChanged
        If EditorIndex = 0 Then Return
        ' The target is whichever slot scrlSelectItem currently shows, so the slot must be picked
        ' before its item, amount or chance is edited.
        Resource(EditorIndex).reward.all(scrlSelectItem.Value).id = scrlItemReward.Value
    End Sub

    Private Sub scrlItemVal_ValueChanged(sender As Object, e As EventArgs) Handles scrlItemVal.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).reward.all(scrlSelectItem.Value).value = scrlItemVal.Value
    End Sub

    Private Sub numItemLuck_ValueChanged(sender As Object, e As EventArgs) Handles numItemLuck.ValueChanged
        If EditorIndex = 0 Then Return
        Resource(EditorIndex).reward.all(scrlSelectItem.Value).chance = numItemLuck.Value
    End Sub
End Class
