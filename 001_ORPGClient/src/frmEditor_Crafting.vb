Public Class frmEditor_Crafting
    ''' <summary>
    ''' Requirement slot picked with scrlCrafting; the ItemReq and ItemVal handlers read and write
    ''' that slot of the current recipe.
    ''' </summary>
    Dim CraftingIndex As Long

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged
        Dim i As Long

        If EditorIndex = 0 Then Exit Sub
        ' The selection is saved because removing and re-inserting the entry can change it.
        i = lstIndex.SelectedIndex
        Crafting(EditorIndex).Name = Trim$(txtName.Text)
        ' List positions start at 0 and recipe numbers at 1, so recipe 5 is replaced at position 4
        ' with "5: " and its name.
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Crafting(EditorIndex).Name)
        lstIndex.SelectedIndex = i
    End Sub

    Private Sub scrlCrafting_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles scrlCrafting.ValueChanged
        CraftingIndex = scrlCrafting.Value
        fraCrafting.Text = "Craft - " & CraftingIndex
        ' Setting these controls fires their change handlers, which write the same values back
        ' into this slot.
        cmbItemReq.SelectedIndex = Crafting(EditorIndex).ItemReq(CraftingIndex)
        scrlItemVal.Value = Crafting(EditorIndex).ItemVal(CraftingIndex)
    End Sub

    Private Sub scrlItemVal_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles scrlItemVal.ValueChanged
        If scrlItemVal.Value > 0 Then
            lblitemVal.Text = "ItemVal: " & scrlItemVal.Value
        Else
            lblitemVal.Text = "ItemVal: None"
        End If

        Crafting(EditorIndex).ItemVal(CraftingIndex) = scrlItemVal.Value
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        ' Save and Close differ only in the second argument passed to SaveEditorData.
        SaveEditorData(13, True, False)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        SaveEditorData(13, False, False)
    End Sub

    Private Sub lstIndex_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lstIndex.Click
        CraftingEditorInit()
    End Sub

    Private Sub txtDesc_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDesc.TextChanged
        ' Edits apply only to recipes numbered 1 to 255.
        If EditorIndex = 0 Or EditorIndex > 255 Then Exit Sub
        If Len(Trim$(txtDesc.Text)) > 0 Then
            Crafting(EditorIndex).Desc = Trim$(txtDesc.Text)
        Else
            Crafting(EditorIndex).Desc = ""
        End If
    End Sub

    Private Sub scrlRewardVal_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles scrlRewardVal.ValueChanged
        If scrlRewardVal.Value > 0 Then
            lblRewardVal.Text = "Reward Val: " & scrlRewardVal.Value
        Else
            lblRewardVal.Text = "Reward Val: None"
        End If

        ' A value of 0 is stored as well; the label just shows it as None.
        Crafting(EditorIndex).RewardVal = scrlRewardVal.Value
    End Sub

    Private Sub cmbItemReq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItemReq.SelectedIndexChanged
        Crafting(EditorIndex).ItemReq(CraftingIndex) = cmbItemReq.SelectedIndex
    End Sub

    Private Sub cmbItemReward_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItemReward.SelectedIndexChanged
        Crafting(EditorIndex).Reward = cmbItemReward.SelectedIndex
        ' Index 0 is stored as the reward but skips the Item lookup, so the scroll bar's enabled
        ' state stays unchanged.
        If cmbItemReward.SelectedIndex = 0 Then Return
        ' The reward quantity can be edited only when the chosen item is stackable.
        scrlRewardVal.Enabled = Item(cmbItemReward.SelectedIndex).Stackable
    End Sub
End Class
