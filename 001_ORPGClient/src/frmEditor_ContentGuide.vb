''' <summary>
''' Edits content guide entries held in the ContentGuide array through a form. Each entry is picked
''' by cmbIndex, and one of its categories by cmbCategoryIndex. Changing either selection calls
''' fillEditor to reload the fields. Every field handler writes its control's value straight into
''' the selected entry or category, so edits change the in-memory data at once. Save and cancel both
''' call File_ContentGuide, with True and False respectively.
''' </summary>
Public Class frmEditor_ContentGuide


    ''' <summary>
    ''' Shares fillEditor with the category selector, so changing either the entry or the category
    ''' refreshes the same set of fields.
    ''' </summary>
    Private Sub cmbIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIndex.SelectedIndexChanged
        fillEditor(modGameEditors.EditorEnum.contentguide, False)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        File_ContentGuide(True)
    End Sub

    ''' <summary>
    ''' Cancel runs the same routine as save but with False, then disposes the form, so a cancelled
    ''' form cannot be shown again.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        File_ContentGuide(False)
        Me.Dispose()
    End Sub

    Private Sub cmbCategoryIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategoryIndex.SelectedIndexChanged
        fillEditor(modGameEditors.EditorEnum.contentguide, False)
    End Sub

    Private Sub txtCategory_TextChanged(sender As Object, e As EventArgs) Handles txtCategory.TextChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).Name = txtCategory.Text
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' Name is the only field stored on the entry itself; the handlers below write to the
        ' selected category.
        ContentGuide(cmbIndex.SelectedIndex).Name = txtName.Text
    End Sub

    Private Sub numLevelRequirement_ValueChanged(sender As Object, e As EventArgs) Handles numLevelRequirement.ValueChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).level = numLevelRequirement.Value
    End Sub

    Private Sub txtDesc_TextChanged(sender As Object, e As EventArgs) Handles txtDesc.TextChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).Desc = txtDesc.Text
    End Sub

    Private Sub numFaceset_ValueChanged(sender As Object, e As EventArgs) Handles numFaceset.ValueChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).faceset = numFaceset.Value
    End Sub

    Private Sub cmbItemRewardIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItemRewardIndex.SelectedIndexChanged
        ' Only loads the item stored in the chosen reward slot into cmbItemReward; nothing is
        ' written here. If this changes cmbItemReward's selection, its handler writes the same
        ' value back to the slot.
        cmbItemReward.SelectedIndex = ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).Reward(cmbItemRewardIndex.SelectedIndex)
    End Sub

    Private Sub cmbItemReward_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItemReward.SelectedIndexChanged
        ' Stores the combo position itself as the reward, so picking the fourth list entry stores
        ' 3 in the selected slot.
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).Reward(cmbItemRewardIndex.SelectedIndex) = cmbItemReward.SelectedIndex
    End Sub

    Private Sub cmbNpc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNpc.SelectedIndexChanged
        ' Like the rewards, the NPC is stored as the combo position, not as a separate id.
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).npc = cmbNpc.SelectedIndex
    End Sub

    Private Sub numMap_ValueChanged(sender As Object, e As EventArgs) Handles numMap.ValueChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).Map = numMap.Value
    End Sub

    Private Sub numMapPosX_ValueChanged(sender As Object, e As EventArgs) Handles numMapPosX.ValueChanged
        ' X and Y are stored separately, so changing one control leaves the other coordinate as it
        ' was.
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).MapPosition.x = numMapPosX.Value
    End Sub

    Private Sub numMapPosY_ValueChanged(sender As Object, e As EventArgs) Handles numMapPosY.ValueChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).MapPosition.y = numMapPosY.Value
    End Sub

    Private Sub numImage_ValueChanged(sender As Object, e As EventArgs) Handles numImage.ValueChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).image = numImage.Value
    End Sub

    Private Sub numMaxLevelReq_ValueChanged(sender As Object, e As EventArgs) Handles numMaxLevelReq.ValueChanged
        ContentGuide(cmbIndex.SelectedIndex).Category(cmbCategoryIndex.SelectedIndex).maxlevel = numMaxLevelReq.Value
    End Sub
End Class
