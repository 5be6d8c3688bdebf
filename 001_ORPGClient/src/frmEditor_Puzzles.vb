''' <summary>
''' Edits puzzles in place: each handler writes its control's value into Puzzle(PuzzleIndex), and
''' PuzzleIndex 0 makes every field handler return without writing. The size controls rebuild the X
''' and Y cell lists, and picking a cell in both lists calls PuzzleCubeEditorInit to load that cell.
''' The cube handlers then write to Cube at the chosen column and row, so the list indexes must line
''' up with cube coordinates.
''' </summary>
Public Class frmEditor_Puzzles

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(EDITOR_PUZZLE, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Close passes False, True where Save passes True, False.
        SaveEditorData(EDITOR_PUZZLE, False, True)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        PuzzleEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If PuzzleIndex = 0 Then Return
        Dim tmpIndex As Integer = lstIndex.SelectedIndex
        Puzzle(PuzzleIndex).Name = Trim(txtName.Text)
        ' Puzzle 1 sits in row 0, so the row to replace is PuzzleIndex - 1.
        lstIndex.Items.RemoveAt(PuzzleIndex - 1)
        lstIndex.Items.Insert(PuzzleIndex - 1, PuzzleIndex & ": " & Puzzle(PuzzleIndex).Name)
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub cmbMap_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMap.SelectedIndexChanged
        ' A cleared combo reports -1, which would otherwise be stored as a map.
        If PuzzleIndex = 0 Or cmbMap.SelectedIndex < 0 Then Return
        Puzzle(PuzzleIndex).Map = cmbMap.SelectedIndex
    End Sub

    Private Sub numSwitchImage_ValueChanged(sender As Object, e As EventArgs) Handles numSwitchImage.ValueChanged
        If PuzzleIndex = 0 Then Return
        Puzzle(PuzzleIndex).SwitchImage = numSwitchImage.Value
    End Sub

    Private Sub numSwitchPosX_ValueChanged(sender As Object, e As EventArgs) Handles numSwitchPosX.ValueChanged
        If PuzzleIndex = 0 Then Return
        Puzzle(PuzzleIndex).SwitchPos.x = numSwitchPosX.Value
    End Sub

    Private Sub numSwitchPosY_ValueChanged(sender As Object, e As EventArgs) Handles numSwitchPosY.ValueChanged
        If PuzzleIndex = 0 Then Return
        Puzzle(PuzzleIndex).SwitchPos.y = numSwitchPosY.Value
    End Sub

    Private Sub numPointX_ValueChanged(sender As Object, e As EventArgs) Handles numPointX.ValueChanged
        If PuzzleIndex = 0 Then Return
        Puzzle(PuzzleIndex).Point.x = numPointX.Value
    End Sub

    Private Sub numPointY_ValueChanged(sender As Object, e As EventArgs) Handles numPointY.ValueChanged
        If PuzzleIndex = 0 Then Return
        Puzzle(PuzzleIndex).Point.y = numPointY.Value
    End Sub

    ''' <summary>
    ''' The cell lists offer None and columns/rows 1 to Size. The cube grid only grows, so a smaller
    ''' size keeps the cells beyond it.
    ''' </summary>
    Private Sub numSize_ValueChanged(sender As Object, e As EventArgs) Handles numSizeX.ValueChanged, numSizeY.ValueChanged
        If PuzzleIndex = 0 Then Return
        ' Both size controls share this handler, and the sender decides which cell list is
        ' rebuilt.
        Dim cmb As ComboBox = If(sender Is numSizeX, cmbPosX, cmbPosY)
        With Puzzle(PuzzleIndex)
            If sender Is numSizeX Then .Size.x = numSizeX.Value Else .Size.y = numSizeY.Value
            ' The cube is reallocated only when it is missing or too small in either dimension, so
            ' shrinking keeps the old array.
            If .Cube Is Nothing OrElse .Cube.GetUpperBound(0) < .Size.x OrElse .Cube.GetUpperBound(1) < .Size.y Then
                ' Using -1 for a missing cube makes the copy loops below run zero times.
                Dim oldX As Integer = If(.Cube Is Nothing, -1, .Cube.GetUpperBound(0))
                Dim oldY As Integer = If(.Cube Is Nothing, -1, .Cube.GetUpperBound(1))
                ' For example, bounds (3, 2) with Size.x set to 5 give a new cube(5, 2); cells 0
                ' to 3 by 0 to 2 are copied and the rest keep default values.
                Dim cube(Math.Max(oldX, .Size.x), Math.Max(oldY, .Size.y)) As PuzzleCubeRec
                For x As Integer = 0 To oldX
                    For y As Integer = 0 To oldY
                        cube(x, y) = .Cube(x, y)
                    Next
                Next
                .Cube = cube
            End If
        End With
        ' Row 0 is "None" and row i holds i, so a list index equals a cube coordinate from 1 to
        ' Size.
        cmb.Items.Clear()
        cmb.Items.Add("None")
        For i As Integer = 1 To CInt(CType(sender, NumericUpDown).Value)
            cmb.Items.Add(i)
        Next
        ' Selecting row 0 raises cmbPos_SelectedIndexChanged, which reloads the cell editor for
        ' the new list.
        cmb.SelectedIndex = 0
    End Sub

    Private Sub cmbPos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPosX.SelectedIndexChanged, cmbPosY.SelectedIndexChanged
        ' Either list can be at -1 while it is being rebuilt, and the cell editor is loaded only
        ' once both have a selection.
        If PuzzleIndex = 0 Or cmbPosX.SelectedIndex < 0 Or cmbPosY.SelectedIndex < 0 Then Return
        PuzzleCubeEditorInit()
    End Sub

    Private Sub numCubeImage_ValueChanged(sender As Object, e As EventArgs) Handles numCubeImage.ValueChanged
        ' Index 0 is "None", so no cube cell is written until a real column and row are both
        ' chosen.
        If PuzzleIndex = 0 Or cmbPosX.SelectedIndex <= 0 Or cmbPosY.SelectedIndex <= 0 Then Return
        Puzzle(PuzzleIndex).Cube(cmbPosX.SelectedIndex, cmbPosY.SelectedIndex).Image = numCubeImage.Value
    End Sub

    Private Sub chkCubeBlock_CheckedChanged(sender As Object, e As EventArgs) Handles chkCubeBlock.CheckedChanged
        If PuzzleIndex = 0 Or cmbPosX.SelectedIndex <= 0 Or cmbPosY.SelectedIndex <= 0 Then Return
        Puzzle(PuzzleIndex).Cube(cmbPosX.SelectedIndex, cmbPosY.SelectedIndex).Block = chkCubeBlock.Checked
    End Sub

    Private Sub chkCubeMove_CheckedChanged(sender As Object, e As EventArgs) Handles chkCubeMove.CheckedChanged
        If PuzzleIndex = 0 Or cmbPosX.SelectedIndex <= 0 Or cmbPosY.SelectedIndex <= 0 Then Return
        Puzzle(PuzzleIndex).Cube(cmbPosX.SelectedIndex, cmbPosY.SelectedIndex).Move = chkCubeMove.Checked
    End Sub

    Private Sub chkCubeKey_CheckedChanged(sender As Object, e As EventArgs) Handles chkCubeKey.CheckedChanged
        If PuzzleIndex = 0 Or cmbPosX.SelectedIndex <= 0 Or cmbPosY.SelectedIndex <= 0 Then Return
        Puzzle(PuzzleIndex).Cube(cmbPosX.SelectedIndex, cmbPosY.SelectedIndex).Key = chkCubeKey.Checked
    End Sub

    Private Sub cmbSwitch_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSwitch.SelectedIndexChanged
        If PuzzleIndex = 0 Or cmbPosX.SelectedIndex <= 0 Or cmbPosY.SelectedIndex <= 0 Then Return
        ' The position in cmbSwitch is stored as the cell's Switch value.
        Puzzle(PuzzleIndex).Cube(cmbPosX.SelectedIndex, cmbPosY.SelectedIndex).Switch = cmbSwitch.SelectedIndex
    End Sub
End Class
