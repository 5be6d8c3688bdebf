''' <summary>
''' Edits entries of the shared Frames array in place, writing to the entry at EditorIndex. Each
''' scroll bar, text box and check box handler copies its control's value straight into one field of
''' that entry, and the scroll bars also refresh their labels. Renaming rewrites the matching list
''' line. Clicking a list entry hands off to FramesEditorInit. The two buttons call SaveEditorData
''' with the same first argument and different second flags.
''' </summary>
Public Class frmFrames
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' Dont worry about objects if we havnt even loaded yet
        If EditorIndex = 0 Then
            Return
        End If

        Dim tmpIndex As Long

        ' The selection is saved here and restored at the end, because removing and reinserting
        ' the current item would otherwise drop or move it.
        tmpIndex = lstIndex.SelectedIndex
        Frames(EditorIndex).Name = Trim$(txtName.Text)

        ' List items are zero-based while EditorIndex is one-based. For example, EditorIndex 3
        ' replaces item 2 with "3: " followed by the trimmed name.
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, CStr(EditorIndex) & ": " & Frames(EditorIndex).Name)
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' This call matches Button2's except that its second argument is False rather than True.
        SaveEditorData(10, False, False)
    End Sub

    ''' <summary>
    ''' Bound to both ValueChanged and Scroll, so one drag can run this twice. Both runs write the
    ''' same value, so the result is the same.
    ''' </summary>
    Private Sub scrlCharacter_Scroll(sender As Object, e As EventArgs) Handles scrlGUIPic.ValueChanged, scrlGUIPic.Scroll
        lblCharacter.Text = "Character: " & scrlGUIPic.Value
        Frames(EditorIndex).Pic = scrlGUIPic.Value
    End Sub

    ''' <summary>
    ''' The four Frame handlers share one pattern: the label shows the raw scroll value, and that
    ''' same value goes into the matching Frame field.
    ''' </summary>
    Private Sub scrlFrame1_Scroll(sender As Object, e As EventArgs) Handles scrlFrame1.ValueChanged
        lblFrame1.Text = "Frame: " & scrlFrame1.Value
        Frames(EditorIndex).Frame1 = scrlFrame1.Value
    End Sub

    Private Sub scrlFrame2_Scroll(sender As Object, e As EventArgs) Handles scrlFrame2.ValueChanged
        lblFrame2.Text = "Frame: " & scrlFrame2.Value
        Frames(EditorIndex).Frame2 = scrlFrame2.Value
    End Sub

    Private Sub scrlFrame3_Scroll(sender As Object, e As EventArgs) Handles scrlFrame3.ValueChanged
        lblFrame3.Text = "Frame: " & scrlFrame3.Value
        Frames(EditorIndex).Frame3 = scrlFrame3.Value
    End Sub

    Private Sub scrlFrame4_Scroll(sender As Object, e As EventArgs) Handles scrlFrame4.ValueChanged
        lblFrame4.Text = "Frame: " & scrlFrame4.Value
        Frames(EditorIndex).Frame4 = scrlFrame4.Value
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ' Selection reloads happen on Click only, not on SelectedIndexChanged, so setting
        ' SelectedIndex from code does not trigger this init.
        FramesEditorInit()
    End Sub

    Private Sub txtTimer1_TextChanged(sender As Object, e As EventArgs) Handles txtTimer1.TextChanged
        Dim tmpValue As Long
        ' TryParse rejects empty or non-numeric text, such as "" or "12a", so the stored Timer1
        ' keeps its previous value until the text parses again.
        If Long.TryParse(txtTimer1.Text, tmpValue) Then Frames(EditorIndex).Timer1 = tmpValue
    End Sub

    Private Sub txtTimer2_TextChanged(sender As Object, e As EventArgs) Handles txtTimer2.TextChanged
        Dim tmpValue As Long
        If Long.TryParse(txtTimer2.Text, tmpValue) Then Frames(EditorIndex).Timer2 = tmpValue
    End Sub

    Private Sub txtTimer3_TextChanged(sender As Object, e As EventArgs) Handles txtTimer3.TextChanged
        Dim tmpValue As Long
        If Long.TryParse(txtTimer3.Text, tmpValue) Then Frames(EditorIndex).Timer3 = tmpValue
    End Sub

    Private Sub txtTimer4_TextChanged(sender As Object, e As EventArgs) Handles txtTimer4.TextChanged
        Dim tmpValue As Long
        If Long.TryParse(txtTimer4.Text, tmpValue) Then Frames(EditorIndex).Timer4 = tmpValue
    End Sub

    ''' <summary>
    ''' The PFrame fields follow the same label-and-store pattern as Frame1 through Frame4.
    ''' </summary>
    Private Sub scrlPFrame1_Scroll(sender As Object, e As EventArgs) Handles scrlPFrame1.ValueChanged
        lblPFrame1.Text = "Frame: " & scrlPFrame1.Value
        Frames(EditorIndex).PFrame1 = scrlPFrame1.Value
    End Sub

    Private Sub scrlPFrame2_Scroll(sender As Object, e As EventArgs) Handles scrlPFrame2.ValueChanged
        lblPFrame2.Text = "Frame: " & scrlPFrame2.Value
        Frames(EditorIndex).PFrame2 = scrlPFrame2.Value
    End Sub

    Private Sub scrlPFrame3_Scroll(sender As Object, e As EventArgs) Handles scrlPFrame3.ValueChanged
        lblPFrame3.Text = "Frame: " & scrlPFrame3.Value
        Frames(EditorIndex).PFrame3 = scrlPFrame3.Value
    End Sub

    Private Sub scrlPFrame4_Scroll(sender As Object, e As EventArgs) Handles scrlPFrame4.ValueChanged
        lblPFrame4.Text = "Frame: " & scrlPFrame4.Value
        Frames(EditorIndex).PFrame4 = scrlPFrame4.Value
    End Sub

    Private Sub scrlPaperdoll_Scroll(sender As Object, e As EventArgs) Handles scrlPaperdoll.ValueChanged

        lblPaperdoll.Text = "Paperdoll: " & scrlPaperdoll.Value
        ' The stored value is the scroll bar's value, and the label shows that same number.
        Frames(EditorIndex).Paperdoll = scrlPaperdoll.Value
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SaveEditorData(10, True, False)
    End Sub

    Private Sub chkPaperdolls_CheckedChanged(sender As Object, e As EventArgs) Handles chkPaperdolls.CheckedChanged
        If chkPaperdolls.Checked = False Then
            ' The check state is stored as 0 or 1 rather than as a Boolean.
            Frames(EditorIndex).PaperCheck = 0
        Else
            Frames(EditorIndex).PaperCheck = 1
        End If
    End Sub

    Private Sub scrlLeft1_Scroll(sender As Object, e As EventArgs) Handles scrlLeft1.ValueChanged

        ' Left1 through Left4 each take their scroll bar's value unchanged, with a "Left: " label.
        lblLeft1.Text = "Left: " & scrlLeft1.Value
        Frames(EditorIndex).Left1 = scrlLeft1.Value
    End Sub

    Private Sub scrlLeft2_Scroll(sender As Object, e As EventArgs) Handles scrlLeft2.ValueChanged

        lblLeft2.Text = "Left: " & scrlLeft2.Value
        Frames(EditorIndex).Left2 = scrlLeft2.Value
    End Sub

    Private Sub scrlLeft3_Scroll(sender As Object, e As EventArgs) Handles scrlLeft3.ValueChanged

        lblLeft3.Text = "Left: " & scrlLeft3.Value
        Frames(EditorIndex).Left3 = scrlLeft3.Value
    End Sub

    Private Sub scrlLeft4_Scroll(sender As Object, e As EventArgs) Handles scrlLeft4.ValueChanged

        lblLeft4.Text = "Left: " & scrlLeft4.Value
        Frames(EditorIndex).Left4 = scrlLeft4.Value
    End Sub

    Private Sub chkKillPaperdoll_CheckedChanged(sender As Object, e As EventArgs) Handles chkKillPaperdoll.CheckedChanged
        If chkKillPaperdoll.Checked = False Then
            ' This uses the same 0/1 encoding as PaperCheck: unchecked stores 0 and checked stores
            ' 1.
            Frames(EditorIndex).KillPaperdoll = 0
        Else
            Frames(EditorIndex).KillPaperdoll = 1
        End If
    End Sub

    ''' <summary>
    ''' Selection changes made from code, such as restoring the selection after a rename, arrive
    ''' here and do nothing.
    ''' </summary>
    Private Sub lstIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstIndex.SelectedIndexChanged

    End Sub
End Class
