''' <summary>
''' Edits animations in place: each control's change handler writes its value straight into
''' Animation(EditorIndex), so nothing is gathered from the form at save time. EditorIndex 0 means
''' no animation is loaded, and every field handler then returns without writing. Clicking the list
''' calls AnimationEditorInit to load the chosen entry, while both buttons pass the work to
''' SaveEditorData with different flags. Controls ending in 0 edit layer1 and those ending in 1 edit
''' layer2.
''' </summary>
Public Class frmAnimation

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Save and Close make the same call and differ only in the second argument.
        SaveEditorData(EDITOR_ANIMATION, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(EDITOR_ANIMATION, False, False)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        AnimationEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' With no animation loaded there is nothing to rename, and the list rows below would be
        ' wrong.
        If EditorIndex = 0 Then Return

        ' Removing and reinserting the row clears the selection, so it is saved here and restored
        ' at the end.
        Dim tmpIndex As Integer = lstIndex.SelectedIndex
        Animation(EditorIndex).Name = Trim(txtName.Text)
        ' Animation 1 sits in row 0, so for EditorIndex 3 row 2 is replaced with "3: " and the
        ' trimmed name.
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, String.Format("{0}: {1}", EditorIndex, Animation(EditorIndex).Name))
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub lstSound_Click(sender As Object, e As EventArgs) Handles lstSound.Click
        ' Row 0 is "None", which clears the sound.
        If lstSound.SelectedIndex < 0 Then Return
        ' Setting the text raises txtSound_TextChanged, which stores it on the animation, so
        ' choosing "None" saves an empty sound.
        txtSound.Text = If(lstSound.SelectedIndex = 0, "", lstSound.SelectedItem.ToString())
    End Sub

    Private Sub txtSound_TextChanged(sender As Object, e As EventArgs) Handles txtSound.TextChanged
        If EditorIndex = 0 Then Return
        ' The text is stored on every change, including text typed by hand rather than picked from
        ' the list.
        Animation(EditorIndex).Sound = txtSound.Text
    End Sub

    Private Sub numSound_ValueChanged(sender As Object, e As EventArgs) Handles numSound.ValueChanged
        If EditorIndex = 0 Then Return
        ' NumericUpDown.Value is a Decimal and is converted to the field's type when assigned.
        Animation(EditorIndex).SoundValue = numSound.Value
    End Sub

    Private Sub scrlSprite0_ValueChanged(sender As Object, e As EventArgs) Handles scrlSprite0.ValueChanged
        If EditorIndex = 0 Then Return
        ' The suffix 0 controls all write to layer1, so each slider edits one field of that layer.
        Animation(EditorIndex).layer(Layers.layer1).sprite = scrlSprite0.Value
    End Sub

    Private Sub scrlFrameCount0_ValueChanged(sender As Object, e As EventArgs) Handles scrlFrameCount0.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer1).frames = scrlFrameCount0.Value
    End Sub

    Private Sub scrlLoopCount0_ValueChanged(sender As Object, e As EventArgs) Handles scrlLoopCount0.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer1).repeat = scrlLoopCount0.Value
    End Sub

    Private Sub scrlLoopTime0_ValueChanged(sender As Object, e As EventArgs) Handles scrlLoopTime0.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer1).duration = scrlLoopTime0.Value
    End Sub

    Private Sub scrlXOffSet0_ValueChanged(sender As Object, e As EventArgs) Handles scrlXOffSet0.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer1).offset.x = scrlXOffSet0.Value
    End Sub

    Private Sub scrlYOffSet0_ValueChanged(sender As Object, e As EventArgs) Handles scrlYOffSet0.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer1).offset.y = scrlYOffSet0.Value
    End Sub

    Private Sub txtColorL1_TextChanged(sender As Object, e As EventArgs) Handles txtColorL1.TextChanged
        If EditorIndex = 0 Then Return
        ' The colour is kept as raw text on every keystroke; it is not checked here.
        Animation(EditorIndex).layer(Layers.layer1).color = txtColorL1.Text
    End Sub

    Private Sub scrlSprite1_ValueChanged(sender As Object, e As EventArgs) Handles scrlSprite1.ValueChanged
        If EditorIndex = 0 Then Return
        ' The suffix 1 controls mirror those above but write to layer2.
        Animation(EditorIndex).layer(Layers.layer2).sprite = scrlSprite1.Value
    End Sub

    Private Sub scrlFrameCount1_ValueChanged(sender As Object, e As EventArgs) Handles scrlFrameCount1.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer2).frames = scrlFrameCount1.Value
    End Sub

    Private Sub scrlLoopCount1_ValueChanged(sender As Object, e As EventArgs) Handles scrlLoopCount1.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer2).repeat = scrlLoopCount1.Value
    End Sub

    Private Sub scrlLoopTime1_ValueChanged(sender As Object, e As EventArgs) Handles scrlLoopTime1.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer2).duration = scrlLoopTime1.Value
    End Sub

    Private Sub scrlXOffSet1_ValueChanged(sender As Object, e As EventArgs) Handles scrlXOffSet1.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer2).offset.x = scrlXOffSet1.Value
    End Sub

    Private Sub scrlYOffSet1_ValueChanged(sender As Object, e As EventArgs) Handles scrlYOffSet1.ValueChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer2).offset.y = scrlYOffSet1.Value
    End Sub

    Private Sub txtColorL2_TextChanged(sender As Object, e As EventArgs) Handles txtColorL2.TextChanged
        If EditorIndex = 0 Then Return
        Animation(EditorIndex).layer(Layers.layer2).color = txtColorL2.Text
    End Sub
End Class
