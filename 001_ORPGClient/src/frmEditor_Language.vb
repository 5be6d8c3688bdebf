''' <summary>
''' Edits the client's Language table. The scroll bar selects a language set, which is stored in
''' TextIndex. The combo box selects one text entry in that set. Changes in the text box and the
''' tutorial number are written straight back into the selected entry as soon as they happen. On
''' load the combo box is filled with 1001 entries and the first one is selected, which loads its
''' message. Save and Close both call SaveEditorData and differ only in the second flag.
''' </summary>
Public Class frmEditor_Language

    ''' <summary>
    ''' Holds the current language set index. The scroll handler keeps it equal to
    ''' scrlLanguage.Value, and every edit handler uses it to index Language.
    ''' </summary>
    Private TextIndex As Long

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(18, True, False)
    End Sub

    Private Sub frmEditor_Language_Load(sender As Object, e As EventArgs) Handles Me.Load
        scrlLanguage.Value = 0

        ' Indices 0 to 760 are labelled with the Lang enum name for that value, and 761 to 1000
        ' are labelled "Unnamed". For example, entry 5 reads "5: " followed by the name GetName
        ' returns for 5.
        For i = 0 To 1000
            If i < 761 Then
                cmbText.Items.Add($"{i}: {[Enum].GetName(GetType(Lang), i)}")
            Else
                cmbText.Items.Add($"{i}: Unnamed")
            End If
        Next

        ' Setting the index raises SelectedIndexChanged, which loads entry 0's message into the
        ' text box.
        cmbText.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' This handles ValueChanged as well as Scroll, so setting Value in code, as Load does, also
    ''' refreshes TextIndex and the shown entry.
    ''' </summary>
    Private Sub scrlLanguage_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrlLanguage.Scroll, scrlLanguage.ValueChanged
        TextIndex = scrlLanguage.Value

        Select Case scrlLanguage.Value
            Case 0
                lblLanguage.Text = "Language: Espanol"
            Case 1
                lblLanguage.Text = "Language: English"
            Case 2
                lblLanguage.Text = "Language: Portugues"
        End Select

        fraText.Text = "Text: " & cmbText.SelectedIndex
        txtLanguage.Text = Language(TextIndex).Text(cmbText.SelectedIndex).Message
        ' A negative Tutorial value is not copied into numTutorial, so the control keeps its
        ' previous value.
        If Language(TextIndex).Text(cmbText.SelectedIndex).Tutorial < 0 Then Exit Sub
        numTutorial.Value = Language(TextIndex).Text(cmbText.SelectedIndex).Tutorial
    End Sub

    Private Sub txtLanguage_TextChanged(sender As Object, e As EventArgs) Handles txtLanguage.TextChanged
        ' This runs on every keystroke. The handlers that load an entry also trigger it, and they
        ' write back the message just read.
        Language(TextIndex).Text(cmbText.SelectedIndex).Message = txtLanguage.Text
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(18, False, False)
    End Sub

    Private Sub cmbText_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbText.SelectedIndexChanged
        txtLanguage.Text = Language(TextIndex).Text(cmbText.SelectedIndex).Message
        fraText.Text = "Text: " & cmbText.SelectedIndex
        If Language(TextIndex).Text(cmbText.SelectedIndex).Tutorial < 0 Then Exit Sub
        numTutorial.Value = Language(TextIndex).Text(cmbText.SelectedIndex).Tutorial
    End Sub

    Private Sub numTutorial_ValueChanged(sender As Object, e As EventArgs) Handles numTutorial.ValueChanged
        ' Loading an entry sets numTutorial.Value, which raises this handler and stores the same
        ' value back.
        Language(TextIndex).Text(cmbText.SelectedIndex).Tutorial = Convert.ToInt32(numTutorial.Value)
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

End Class
