''' <summary>
''' A Windows Forms editor for projectile entries. Each control's change handler writes its value
''' straight into the `Projectil` entry chosen by the shared `EditorIndex`, so edits land in memory
''' as soon as a control changes. Clicking the list calls `ProjectilEditorInit`, Save calls
''' `SaveEditorData` with fixed arguments, Close calls `ProjectilEditorCancel`, and a timer calls
''' the preview draw. The scroll-bar handlers also refresh their caption labels.
''' </summary>
Public Class frmProjectile

    ''' <summary>
    ''' This handles both `ValueChanged` and `Scroll`, so one drag can run it twice, writing the
    ''' same value each time.
    ''' </summary>
    Private Sub scrlProjectilPic_Scroll(sender As Object, e As EventArgs) Handles scrlProjectilPic.ValueChanged, scrlProjectilPic.Scroll
        ' Only indexes 1 to 2000 pass this check. For example, index 5 with value 12 shows "Img:
        ' 12" and sets `Pic` to 12.
        If EditorIndex = 0 Or EditorIndex > 2000 Then Return

        lblProjectilPic.Text = "Img: " & scrlProjectilPic.Value
        Projectil(EditorIndex).Pic = scrlProjectilPic.Value
    End Sub

    Private Sub scrlProjectilRange_Scroll(sender As Object, e As EventArgs) Handles scrlProjectilRange.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Return

        lblProjectilRange.Text = "Rango: " & scrlProjectilRange.Value
        Projectil(EditorIndex).Range = scrlProjectilRange.Value
    End Sub

    Private Sub scrlProjectilSpeed_Scroll(sender As Object, e As EventArgs) Handles scrlProjectilSpeed.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Return

        lblProjectilSpeed.Text = "Velocidad: " & scrlProjectilSpeed.Value
        Projectil(EditorIndex).Speed = scrlProjectilSpeed.Value
    End Sub

    Private Sub scrlProjectilDamage_Scroll(sender As Object, e As EventArgs) Handles scrlProjectilDamage.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Return

        lblProjectilDamage.Text = "Golpe: " & scrlProjectilDamage.Value
        Projectil(EditorIndex).Damage = scrlProjectilDamage.Value
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(8, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ProjectilEditorCancel()
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ProjectilEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If EditorIndex = 0 Then Return

        Dim tmpIndex As Long

        ' List rows are zero-based while entries start at 1, so entry 3 sits at row 2 as "3:
        ' name". Removing that row can clear the selection, so the selection is saved first and
        ' restored afterwards.
        tmpIndex = lstIndex.SelectedIndex
        Projectil(EditorIndex).Name = Trim(txtName.Text)
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Projectil(EditorIndex).Name)
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub tmrProjectil_Tick(sender As Object, e As EventArgs) Handles tmrProjectil.Tick
        If Not Visible Then Return

        ' The preview is drawn only in the Normal window state, so minimized and maximized windows
        ' skip drawing.
        If Me.WindowState = FormWindowState.Normal Then EditorProjectil_DrawProjectil()

    End Sub

    Private Sub chkLight_CheckedChanged(sender As Object, e As EventArgs) Handles chkLight.CheckedChanged
        Projectil(EditorIndex).Light = chkLight.Checked
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        ' The combo's row position is stored as the value, so reordering the combo's items changes
        ' what gets saved. When nothing is selected, -1 is stored.
        Projectil(EditorIndex).Int(MyProjectilInt.Type) = cmbType.SelectedIndex
    End Sub

    Private Sub cmbBuff_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuff.SelectedIndexChanged
        Projectil(EditorIndex).Int(MyProjectilInt.Buff) = cmbBuff.SelectedIndex
    End Sub

    Private Sub cmbAnimation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAnimation.SelectedIndexChanged
        Projectil(EditorIndex).Animation = cmbAnimation.SelectedIndex
    End Sub

    Private Sub numShieldBreaker_ValueChanged(sender As Object, e As EventArgs) Handles numShieldBreaker.ValueChanged
        ' `CInt` rounds the control's decimal value to an integer, so any fraction is lost.
        Projectil(EditorIndex).Int(MyProjectilInt.ShieldBreaker) = CInt(numShieldBreaker.Value)
    End Sub

    Private Sub cmbItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItem.SelectedIndexChanged
        Projectil(EditorIndex).Int(MyProjectilInt.projectile) = cmbItem.SelectedIndex
    End Sub

    Private Sub cmbSkill_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSkill.SelectedIndexChanged
        Projectil(EditorIndex).Int(MyProjectilInt.skill) = cmbSkill.SelectedIndex
    End Sub
End Class
