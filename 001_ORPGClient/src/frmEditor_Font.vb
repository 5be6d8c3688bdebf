''' <summary>
''' Edits the in-memory FontData table, where each handler writes its control's value into the entry
''' for the selected list row, at row index plus one. cmbFont picks which Font sub-entry numFont
''' shows and edits. Save calls SaveFileFont, Cancel calls LoadFileFont to reload the data and drop
''' unsaved edits, and clicking a row calls FontEditorInit.
''' </summary>
Public Class frmEditor_Font

#Region "Form"
    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Call SaveFileFont()
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click

        FontEditorInit()
    End Sub

#End Region

#Region "Properties"
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Dim x As Integer,
            i As Integer
        i = lstIndex.SelectedIndex + 1
        ' Only slots 1 to 20 are renamed; with no row selected SelectedIndex is -1, so i is 0 and
        ' the handler exits.
        If i <= 0 Or i > 20 Then Exit Sub
        x = lstIndex.SelectedIndex

        FontData(i).Name = Trim$(txtName.Text)

        ' The row text is rebuilt, for slot 3, as "#3 " plus the trimmed name; x restores the
        ' selection that removing the selected row clears.
        lstIndex.Items.RemoveAt(i - 1)
        lstIndex.Items.Insert(i - 1, "#" & i & " " & FontData(i).Name)
        lstIndex.SelectedIndex = x
    End Sub

    Private Sub numFont_ValueChanged(sender As Object, e As EventArgs) Handles numFont.ValueChanged
        FontData(lstIndex.SelectedIndex + 1).Font(cmbFont.SelectedIndex + 1) = numFont.Value
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        LoadFileFont()
    End Sub

    Private Sub cmbFont_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFont.SelectedIndexChanged
        numFont.Value = FontData(lstIndex.SelectedIndex + 1).Font(cmbFont.SelectedIndex + 1)
    End Sub

    Private Sub numFontSprite_ValueChanged(sender As Object, e As EventArgs) Handles numFontSprite.ValueChanged
        FontData(lstIndex.SelectedIndex + 1).Sprite = numFontSprite.Value
    End Sub

    Private Sub numSeparation_ValueChanged(sender As Object, e As EventArgs) Handles numSeparation.ValueChanged
        FontData(lstIndex.SelectedIndex + 1).Separation = numSeparation.Value
    End Sub

    Private Sub numHeight_ValueChanged(sender As Object, e As EventArgs) Handles numHeight.ValueChanged
        FontData(lstIndex.SelectedIndex + 1).Height = numHeight.Value
    End Sub
#End Region
End Class
