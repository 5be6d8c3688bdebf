''' <summary>
''' Edits one shop record in place, copying each control's value into Shop(EditorIndex) as it
''' changes. List clicks run ShopEditorInit, and Save and Close go through SaveEditorData with
''' EDITOR_SHOP. Trade slots are edited through lstTradeItem: choosing a row loads that slot into
''' cmbItem and cmbCostItem. Committing a choice in either combo writes it back, calls
''' UpdateShopTrade and reselects the row.
''' </summary>
Public Class frmShop

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveEditorData(EDITOR_SHOP, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(EDITOR_SHOP, False, False)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ShopEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If EditorIndex = 0 Then Return
        ' The rename works as in the other editors: row EditorIndex - 1 is rebuilt as "n: name",
        ' and the selection that RemoveAt clears is put back.
        Dim tmpIndex As Integer = lstIndex.SelectedIndex
        Shop(EditorIndex).Name = Trim(txtName.Text)
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Shop(EditorIndex).Name)
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub numBuyRate_ValueChanged(sender As Object, e As EventArgs) Handles numBuyRate.ValueChanged
        If EditorIndex = 0 Then Return
        Shop(EditorIndex).BuyRate = numBuyRate.Value
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        ' The guard keeps the -1 of a cleared combo out of Type; the stored value is the row
        ' position.
        If EditorIndex = 0 Or cmbType.SelectedIndex < 0 Then Return
        Shop(EditorIndex).Type = cmbType.SelectedIndex
    End Sub

    Private Sub scrlPic_ValueChanged(sender As Object, e As EventArgs) Handles scrlPic.ValueChanged
        If EditorIndex = 0 Then Return
        Shop(EditorIndex).Pic = scrlPic.Value
    End Sub

    Private Sub cmbPriceItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPriceItem.SelectedIndexChanged
        If EditorIndex = 0 Or cmbPriceItem.SelectedIndex < 0 Then Return
        Shop(EditorIndex).PriceItem = cmbPriceItem.SelectedIndex
    End Sub

    Private Sub lstTradeItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTradeItem.SelectedIndexChanged
        If EditorIndex = 0 Then Return
        ' Row k is trade slot k + 1; its items are shown in the two combos below.
        If lstTradeItem.SelectedIndex < 0 Then Return
        With Shop(EditorIndex).TradeItem(lstTradeItem.SelectedIndex + 1)
            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so loading
            ' a slot here stores nothing; the combos write back only on a user's choice. Item and
            ' CostItem must lie between -1 and the combo's last row, or the assignment throws.
            cmbItem.SelectedIndex = .Item
            cmbCostItem.SelectedIndex = .CostItem
        End With
    End Sub

    Private Sub cmbItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cmbItem.SelectionChangeCommitted
        If EditorIndex = 0 Or lstTradeItem.SelectedIndex < 0 Then Return
        ' The row is kept before UpdateShopTrade and selected again after it, so the next edit
        ' still targets slot tmpIndex + 1. If the selection had moved, setting it raises
        ' lstTradeItem_SelectedIndexChanged, which reloads both combos from the slot just written.
        Dim tmpIndex As Integer = lstTradeItem.SelectedIndex
        Shop(EditorIndex).TradeItem(tmpIndex + 1).Item = cmbItem.SelectedIndex
        UpdateShopTrade()
        lstTradeItem.SelectedIndex = tmpIndex
    End Sub

    Private Sub cmbCostItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cmbCostItem.SelectionChangeCommitted
        If EditorIndex = 0 Or lstTradeItem.SelectedIndex < 0 Then Return
        Dim tmpIndex As Integer = lstTradeItem.SelectedIndex
        Shop(EditorIndex).TradeItem(tmpIndex + 1).CostItem = cmbCostItem.SelectedIndex
        UpdateShopTrade()
        lstTradeItem.SelectedIndex = tmpIndex
    End Sub
End Class
