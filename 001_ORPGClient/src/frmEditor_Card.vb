''' <summary>
''' Copies values from the form's controls into the Card record at EditorIndex, and the labels echo
''' what was chosen. Clicking an entry in lstIndex calls CardEditorInit. Close and Save both call
''' SaveEditorData with 11 and differ only in the second argument. Each edit handler writes straight
''' into the shared Card array and keeps no state of its own. The scroll-bar and description
''' handlers skip edits when EditorIndex is 0 or above 255, the name handler only when it is 0, and
''' the offset and icon handlers have no such check.
''' </summary>
Public Class frmEditor_Card


#Region "Editor"

    Private Sub scrlNpc_ValueChanged(sender As Object, e As EventArgs) Handles scrlNpc.ValueChanged
        ' dont save if not engaged
        If EditorIndex = 0 Or EditorIndex > 255 Then
            Exit Sub
        End If

        If scrlNpc.Value > 0 And scrlNpc.Value <= 500 Then
            lblNpc.Text = "NPC: " & scrlNpc.Value & " " & Trim$(Npc(scrlNpc.Value).Name)
        Else
            lblNpc.Text = "NPC: None"
        End If

        Card(EditorIndex).Num = scrlNpc.Value
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' dont save if not engaged
        If EditorIndex = 0 Then
            Exit Sub
        End If

        ' save selected index
        Dim tmpindex As Long = lstIndex.SelectedIndex

        ' update 
        Card(EditorIndex).Name = Trim$(txtName.Text)

        ' repopulate list
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        ' The list is zero-based while card numbers start at 1, so card 3 is row 2, shown as "3:
        ' Name".
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Card(EditorIndex).Name)
        ' Puts back the selection saved before the row was replaced, so the highlight stays on the
        ' edited card.
        lstIndex.SelectedIndex = CInt(tmpindex)
    End Sub

    Private Sub txtDesc_TextChanged(sender As Object, e As EventArgs) Handles txtDesc.TextChanged
        ' dont save if not engaged
        If EditorIndex = 0 Or EditorIndex > 255 Then
            Exit Sub
        End If

        ' Text that is only whitespace trims to length 0 and is stored as an empty description.
        If Len(Trim$(txtDesc.Text)) > 0 Then
            Card(EditorIndex).Desc = Trim$(txtDesc.Text)
        Else
            Card(EditorIndex).Desc = ""
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(11, False, False)
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(11, True, False)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        CardEditorInit()
    End Sub

    Private Sub scrlCardSprite_ValueChanged(sender As Object, e As EventArgs) Handles scrlCardSprite.ValueChanged
        ' dont save if not engaged
        If EditorIndex = 0 Or EditorIndex > 255 Then
            Exit Sub
        End If

        If scrlCardSprite.Value > 0 Then
            lblCardSprite.Text = "Sprite: " & scrlCardSprite.Value
        Else
            lblCardSprite.Text = "Sprite: 0"
        End If

        Card(EditorIndex).Sprite = scrlCardSprite.Value
    End Sub

    Private Sub scrlCard_ValueChanged(sender As Object, e As EventArgs) Handles scrlCard.ValueChanged
        ' dont save if not engaged
        If EditorIndex = 0 Or EditorIndex > 255 Then
            Exit Sub
        End If

        If scrlCard.Value > 0 Then
            lblCard.Text = "Card: " & scrlCard.Value
        Else
            lblCard.Text = "Card: 0"
        End If

        Card(EditorIndex).Card = scrlCard.Value
    End Sub

    Private Sub numOffsetX_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetX.ValueChanged
        ' Convert.ToInt32 rounds the decimal control value to the nearest integer, with halves
        ' going to the even number, so 2.5 becomes 2.
        Card(EditorIndex).Offset.x = System.Convert.ToInt32(numOffsetX.Value)
    End Sub

    Private Sub numOffsetY_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetY.ValueChanged
        Card(EditorIndex).Offset.y = System.Convert.ToInt32(numOffsetY.Value)
    End Sub

    Private Sub cmbIcon_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIcon.SelectedIndexChanged
        Card(EditorIndex).Icon = cmbIcon.SelectedIndex
    End Sub

#End Region

End Class
