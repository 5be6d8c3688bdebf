' Lets the user pick a minigame type and a slot within it, then writes category and subcategory
' choices directly into that slot of MinigameList. Changing the type or slot calls fillEditor to
' refresh the form. Save and Cancel both pass 44 to SaveEditorData and differ only in the two
' flags.
Imports System.Windows.Forms
Public Class frmEditor_Minigame

    Private Sub cmbMinigameType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMinigameType.SelectedIndexChanged
        fillEditor(EditorEnum.minigame, False)
    End Sub

    Private Sub cmbMinigame_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMinigame.SelectedIndexChanged
        fillEditor(EditorEnum.minigame, False)
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        SaveEditorData(44, True, False)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        SaveEditorData(44, False, True)
    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged
        ' Either selector can be -1 when nothing is chosen, and indexing MinigameList with -1
        ' would throw.
        If cmbMinigameType.SelectedIndex < 0 OrElse cmbMinigame.SelectedIndex < 0 Then Exit Sub
        MinigameList(cmbMinigameType.SelectedIndex).slot(cmbMinigame.SelectedIndex).category = cmbCategory.SelectedIndex

    End Sub

    Private Sub cmbSubCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSubCategory.SelectedIndexChanged
        If cmbMinigameType.SelectedIndex < 0 OrElse cmbMinigame.SelectedIndex < 0 Then Exit Sub
        ' The subcategory is stored as its list position, so the order of items in cmbSubCategory
        ' decides the saved number.
        MinigameList(cmbMinigameType.SelectedIndex).slot(cmbMinigame.SelectedIndex).subcategory = cmbSubCategory.SelectedIndex
    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
End Class
