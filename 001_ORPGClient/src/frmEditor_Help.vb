''' <summary>
''' Edits in-memory Help entries, each holding a Name and Text per language plus an Image number,
''' with cmbIndex choosing the entry and cmbLanguage the language slot. Load fills both lists and
''' selects the first item of each, and the selection handlers then copy that entry into the text
''' boxes through HelpEditorInit. Each edit in a box writes straight back into Help for the current
''' entry and language. Save calls SaveHelp, and Cancel calls LoadHelp instead.
''' </summary>
Public Class frmEditor_Help
    Public EditorHelp As Integer

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Help(cmbIndex.SelectedIndex).Name(cmbLanguage.SelectedIndex) = txtName.Text
    End Sub

    Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtText.TextChanged
        Help(cmbIndex.SelectedIndex).Text(cmbLanguage.SelectedIndex) = txtText.Text
    End Sub

    Private Sub numImage_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numImage.ValueChanged
        Help(cmbIndex.SelectedIndex).Image = Me.numImage.Value
    End Sub

    Private Sub frmEditor_Help_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.cmbLanguage.Items.Clear()

        ' The range 0 To 2 adds three names, and each item's position is the language index used
        ' into Name and Text.
        For i = 0 To 2
            Me.cmbLanguage.Items.Add(modGeneral.GetEnumName(i, GetType(modLanguage.MyLanguage)))
        Next

        Me.cmbIndex.Items.Clear()

        ' The loop includes MaxHelpItems, so there are MaxHelpItems + 1 rows, each labelled by its
        ' first-language name, e.g. "3: " followed by Help(3).Name(0).
        For i As Integer = 0 To MaxHelpItems
            Me.cmbIndex.Items.Add(String.Format("{0}: {1}", i, Help(i).Name(0)))
        Next

        Me.cmbLanguage.SelectedIndex = 0
        ' Language is selected first, so HelpEditorInit exits while cmbIndex is still -1. Setting
        ' cmbIndex to 0 then loads entry 0 with both indexes valid.
        Me.cmbIndex.SelectedIndex = 0

    End Sub

    Private Sub HelpEditorInit()
        If cmbIndex.SelectedIndex < 0 Or cmbLanguage.SelectedIndex < 0 Then Exit Sub
        Me.txtName.Text = Help(cmbIndex.SelectedIndex).Name(cmbLanguage.SelectedIndex)
        Me.txtText.Text = Help(cmbIndex.SelectedIndex).Text(cmbLanguage.SelectedIndex)
        Me.numImage.Value = Help(cmbIndex.SelectedIndex).Image
    End Sub


    Private Sub cmbIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIndex.SelectedIndexChanged
        HelpEditorInit()
    End Sub

    Private Sub cmbLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLanguage.SelectedIndexChanged
        HelpEditorInit()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveHelp()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel reloads Help through LoadHelp rather than saving it.
        LoadHelp()
    End Sub
End Class
