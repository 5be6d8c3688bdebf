' Edits the MapTopo entry chosen in lstIndex, whose number is EditorIndex, and writes each control
' change straight into MapTopo(EditorIndex) as it happens; saving and closing go to SaveEditorData
' and MapTopoEditorCancel. A scroll bar picks a slot, MapTopoIndex, whose Item, ItemVal and Luck
' the other controls show and set, while Depth applies to the whole entry.
Imports System.Windows.Forms

Public Class frmEditor_MapTopo

    ''' <summary>
    ''' Set only by scrlMapTopo, so it stays 0 until that scroll bar first changes.
    ''' </summary>
    Dim MapTopoIndex As Long

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(14, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        MapTopoEditorCancel()
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        MapTopoEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' EditorIndex 0 means no entry is chosen; entries are 1-based but list rows are 0-based,
        ' so entry 3 is row 2.
        If EditorIndex = 0 Then Exit Sub

        Dim n As Long
        ' The row is replaced below to refresh its text, which can drop the selection, so it is
        ' saved here and restored afterwards.
        n = lstIndex.SelectedIndex

        MapTopo(EditorIndex).Name = Trim(txtName.Text)

        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & MapTopo(EditorIndex).Name)
        lstIndex.SelectedIndex = n
    End Sub

    Private Sub scrlMapTopo_Scroll(sender As Object, e As EventArgs) Handles scrlMapTopo.ValueChanged
        MapTopoIndex = scrlMapTopo.Value
        fraMapTopo.Text = "MapTopo: " & MapTopoIndex
        ' Setting these controls fires their own handlers, which write the same values back and
        ' refresh the labels.
        cmbItem.SelectedIndex = MapTopo(EditorIndex).Item(MapTopoIndex)
        scrlMapTopoItemVal.Value = MapTopo(EditorIndex).ItemVal(MapTopoIndex)
        scrlMapTopoLuck.Value = MapTopo(EditorIndex).Luck(MapTopoIndex)
    End Sub

    Private Sub scrlMapTopoItemVal_Scroll(sender As Object, e As EventArgs) Handles scrlMapTopoItemVal.ValueChanged
        lblMapTopoItemVal.Text = "ItemVal: " & IIf(scrlMapTopoItemVal.Value > 0, scrlMapTopoItemVal.Value.ToString, "None")
        MapTopo(EditorIndex).ItemVal(MapTopoIndex) = scrlMapTopoItemVal.Value
    End Sub

    Private Sub scrlMapTopoLuck_Scroll(sender As Object, e As EventArgs) Handles scrlMapTopoLuck.ValueChanged
        If scrlMapTopoLuck.Value > 0 Then
            lblMapTopoLuck.Text = "Luck: " & scrlMapTopoLuck.Value
        Else
            lblMapTopoLuck.Text = "Luck: None"
        End If

        MapTopo(EditorIndex).Luck(MapTopoIndex) = scrlMapTopoLuck.Value
    End Sub


    Private Sub scrlMapTopoDept_Scroll(sender As Object, e As EventArgs) Handles scrlMapTopoDept.ValueChanged
        If scrlMapTopoDept.Value > 0 Then
            lblMapTopoDept.Text = "Depth: " & scrlMapTopoDept.Value
        Else
            lblMapTopoDept.Text = "Depth: None"
        End If

        ' Unlike the other values, Depth is not kept per slot.
        MapTopo(EditorIndex).Depth = scrlMapTopoDept.Value
    End Sub


    Private Sub cmbItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItem.SelectedIndexChanged
        ' The combo position itself is stored, and the slot scroll handler reads it back as a
        ' position.
        MapTopo(EditorIndex).Item(MapTopoIndex) = cmbItem.SelectedIndex
    End Sub

End Class
