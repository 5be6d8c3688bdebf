Imports ORPGClient.modGlobals
Imports ORPGClient.modConstants
Imports ORPGClient.modGeneral

Public Class frm_SelectIndex

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Dim ObjData As String
        Dim i As Integer
        Dim MaxLen As Integer
        MaxLen = lstIndex.Items.Count - 1 'this whole chunk deals with the list and textsearch

        ' An empty filter leaves the current selection unchanged.
        If Len(txtSearch.Text) > 0 Then 'make sure there is text in the filter textbox
            For i = 0 To MaxLen 'loop through the list of items
                ObjData = lstIndex.Items(i)
                ' Case-insensitive substring match; every hit overwrites the selection, so the
                ' last matching item stays selected.
                If InStr(ObjData.ToLower, txtSearch.Text.ToLower) <> 0 Then
                    lstIndex.SelectedItem = ObjData
                End If
            Next
        End If
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        If lstIndex.SelectedIndex >= 0 Then frmQuest.cmbOwner.SelectedIndex = lstIndex.SelectedIndex

    End Sub

    Private Sub frm_SelectIndex_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
