''' <summary>
''' Edits up to 30 World entries, where lstIndex row r maps to World(r + 1). Each world holds a grid
''' of Files × Columns map slots, stored one-based in World(i).Map; btnSet sizes that array and
''' fills cmbSelect with one entry per slot. Choosing a slot loads its map number and status into
''' cmbMap and cmbStatus, whose indexes equal the stored values, and changing either combo writes
''' back into that slot. The other handlers copy control values straight into the selected world,
''' and Save_World or Load_World persist or reload the data.
''' </summary>
Public Class frmEditor_World

    Public Sub New()
        InitializeComponent()
        AddHandler cmbSelect.SelectedIndexChanged, AddressOf cmbSelect_SelectedIndexChanged
        AddHandler cmbMap.SelectedIndexChanged, AddressOf cmbMap_SelectedIndexChanged
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        WorldEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Dim I As Integer
        Dim z As Integer

        ' Row 2 gives z = 3, shown as "#3 Name"; rows outside 1..30 exit.
        z = lstIndex.SelectedIndex + 1
        If z <= 0 Or z > 30 Then Exit Sub

        I = lstIndex.SelectedIndex
        World(z).Name = Trim(txtName.Text)
        lstIndex.Items.RemoveAt(z - 1)
        lstIndex.Items.Insert(z - 1, String.Format("#{0} {1}", z, World(z).Name))
        lstIndex.SelectedIndex = I
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Save_World()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Load_World()
    End Sub

    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click
        Dim i As Integer
        Dim a As Integer
        i = lstIndex.SelectedIndex + 1

        World(i).Files = numFiles.Value
        World(i).Column = numColumns.Value

        ' The slot count is Files × Columns, e.g. 3 × 4 = 12; ReDim Preserve keeps the existing
        ' slots and sizes Map to 0..12, leaving slot 0 unused.
        a = numFiles.Value * numColumns.Value
        If a > 0 Then
            cmbSelect.Enabled = True
            cmbMap.Enabled = True
            cmbStatus.Enabled = True
            ReDim Preserve World(i).Map(a)

            cmbSelect.Items.Clear()
            For n As Integer = 1 To a
                cmbSelect.Items.Add("#" & n & " " & AdminInfo.Map(World(i).Map(n).Num))

            Next
        Else
            ' With no slots, the Map array is left unchanged and the slot combos are disabled.
            cmbSelect.Enabled = False
            cmbMap.Enabled = False
            cmbStatus.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the map and status of the chosen slot; cmbMap's index is the map number (0 = None).
    ''' </summary>
    Private Sub cmbSelect_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim i As Integer = lstIndex.SelectedIndex + 1
        Dim slot As Integer = cmbSelect.SelectedIndex + 1
        If i < 1 Or i > 30 Or slot < 1 Then Exit Sub
        If IsNothing(World(i).Map) OrElse slot > UBound(World(i).Map) Then Exit Sub
        cmbMap.SelectedIndex = World(i).Map(slot).Num
        cmbStatus.SelectedIndex = World(i).Map(slot).Status
    End Sub

    ''' <summary>
    ''' Puts the chosen map into the selected slot and renames the slot's entry to match.
    ''' </summary>
    Private Sub cmbMap_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim i As Integer = lstIndex.SelectedIndex + 1
        Dim slot As Integer = cmbSelect.SelectedIndex + 1
        If i < 1 Or i > 30 Or slot < 1 Or cmbMap.SelectedIndex < 0 Then Exit Sub
        If IsNothing(World(i).Map) OrElse slot > UBound(World(i).Map) Then Exit Sub
        ' Loading a slot sets cmbMap, which raises this handler; this equality check makes that
        ' call a no-op.
        If World(i).Map(slot).Num = cmbMap.SelectedIndex Then Exit Sub
        World(i).Map(slot).Num = cmbMap.SelectedIndex
        cmbSelect.Items(slot - 1) = "#" & slot & " " & AdminInfo.Map(World(i).Map(slot).Num)
    End Sub

    Private Sub numSprite_ValueChanged(sender As Object, e As EventArgs) Handles numSprite.ValueChanged
        World(lstIndex.SelectedIndex + 1).Sprite = numSprite.Value
    End Sub

    Private Sub numSize_ValueChanged(sender As Object, e As EventArgs) Handles numSizeX.ValueChanged
        World(lstIndex.SelectedIndex + 1).sizeX = numSizeX.Value
    End Sub

    Private Sub cmbStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStatus.SelectedIndexChanged
        ' Uses the same one-based mapping, so combo index n is slot n + 1.
        World(lstIndex.SelectedIndex + 1).Map(cmbSelect.SelectedIndex + 1).Status = cmbStatus.SelectedIndex
    End Sub

    Private Sub numSizeY_ValueChanged(sender As Object, e As EventArgs) Handles numSizeY.ValueChanged
        World(lstIndex.SelectedIndex + 1).sizeY = numSizeY.Value
    End Sub

    Private Sub numOffsetX_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetX.ValueChanged
        World(lstIndex.SelectedIndex + 1).offsetX = numOffsetX.Value
    End Sub

    Private Sub numOffsetY_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetY.ValueChanged
        World(lstIndex.SelectedIndex + 1).offsetY = numOffsetY.Value
    End Sub
End Class
