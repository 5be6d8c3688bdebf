''' <summary>
''' Edits one map moral record at a time in the shared Moral array, addressed by EditorIndex. Every
''' control handler writes its value straight into Moral(EditorIndex): checkboxes fill numbered bool
''' slots, the ranking combo fills int(1), and two checkboxes fill named allow fields. Clicking the
''' list hands control to MoralEditorInit, which the delete handler also calls after clearing a
''' record. The save and close buttons both call SaveEditorData with the same first and third
''' arguments and differ only in the second.
''' </summary>
Public Class frmMap_Moral

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' With index 0 the list position EditorIndex - 1 would be -1, so RemoveAt and Insert would
        ' throw.
        If EditorIndex = 0 Then Return
        ' The selection is kept before the entry is replaced, because removing the selected item
        ' clears the list's selection.
        Dim n As Long = lstIndex.SelectedIndex
        Moral(EditorIndex).Name = Trim(txtName.Text)
        ' List entries are one-based record numbers shown at zero-based positions, so record 3
        ' named "Cave" is the item at position 2 with the text "3: Cave".
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, EditorIndex & ": " & Moral(EditorIndex).Name)
        ' Putting the selection back keeps the highlight on the edited record; CInt is needed
        ' because n was stored as Long.
        lstIndex.SelectedIndex = CInt(n)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        MoralEditorInit()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' The True second argument is the only difference from the close handler's call.
        SaveEditorData(9, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(9, False, False)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' NotValid checks EditorIndex against MAX_MAPMORAL before anything is cleared.
        If NotValid(EditorIndex, MAX_MAPMORAL) Then Exit Sub

        ClearMoral(EditorIndex)

        ' The init call runs again so the form shows the record as ClearMoral left it.
        MoralEditorInit()
    End Sub

    Private Sub chkCanPK_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanPK.CheckedChanged
        ' Each flag sits at a fixed slot number that does not follow the form's layout, for
        ' example item pickup at 6 and item drop at 5. Changing a number gives the stored flag a
        ' different meaning. CheckedChanged also fires when code sets Checked, so these handlers
        ' write into the current record whenever values are loaded into the boxes.
        Moral(EditorIndex).bool(1) = chkCanPK.Checked
    End Sub

    Private Sub chkCanPickupItem_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanPickupItem.CheckedChanged
        Moral(EditorIndex).bool(6) = chkCanPickupItem.Checked
    End Sub

    Private Sub chkCanCast_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanCast.CheckedChanged
        Moral(EditorIndex).bool(2) = chkCanCast.Checked
    End Sub

    Private Sub chkCanDropItem_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanDropItem.CheckedChanged
        Moral(EditorIndex).bool(5) = chkCanDropItem.Checked
    End Sub

    Private Sub chkCanUseItem_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanUseItem.CheckedChanged
        Moral(EditorIndex).bool(3) = chkCanUseItem.Checked
    End Sub

    Private Sub chkLoseExp_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoseExp.CheckedChanged
        Moral(EditorIndex).bool(4) = chkLoseExp.Checked
    End Sub

    Private Sub chkPartyQuest_CheckedChanged(sender As Object, e As EventArgs) Handles chkPartyQuest.CheckedChanged
        Moral(EditorIndex).bool(7) = chkPartyQuest.Checked
    End Sub

    Private Sub chkCanRespawn_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanRespawn.CheckedChanged
        Moral(EditorIndex).bool(8) = chkCanRespawn.Checked
    End Sub

    Private Sub chkVitalRegen_CheckedChanged(sender As Object, e As EventArgs) Handles chkVitalRegen.CheckedChanged
        Moral(EditorIndex).bool(9) = chkVitalRegen.Checked
    End Sub

    Private Sub chkisEvent_CheckedChanged(sender As Object, e As EventArgs) Handles chkisEvent.CheckedChanged
        Moral(EditorIndex).bool(10) = chkisEvent.Checked
    End Sub

    Private Sub chkPlayerBlock_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlayerBlock.CheckedChanged
        Moral(EditorIndex).bool(11) = chkPlayerBlock.Checked
    End Sub

    Private Sub chkNoManaCost_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoManaCost.CheckedChanged
        Moral(EditorIndex).bool(12) = chkNoManaCost.Checked
    End Sub

    Private Sub chkCanDrill_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanDrill.CheckedChanged
        Moral(EditorIndex).bool(13) = chkCanDrill.Checked
    End Sub

    Private Sub chkIsFestival_CheckedChanged(sender As Object, e As EventArgs) Handles chkIsFestival.CheckedChanged
        Moral(EditorIndex).bool(14) = chkIsFestival.Checked
    End Sub

    Private Sub chkLeaveIfLogOut_CheckedChanged(sender As Object, e As EventArgs) Handles chkLeaveIfLogOut.CheckedChanged
        Moral(EditorIndex).bool(15) = chkLeaveIfLogOut.Checked
    End Sub

    Private Sub chkCanSummon_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanSummon.CheckedChanged
        Moral(EditorIndex).bool(16) = chkCanSummon.Checked
    End Sub

    Private Sub chkIsOXZone_CheckedChanged(sender As Object, e As EventArgs) Handles chkIsOXZone.CheckedChanged
        Moral(EditorIndex).bool(17) = chkIsOXZone.Checked
    End Sub

    Private Sub chkJail_CheckedChanged(sender As Object, e As EventArgs) Handles chkJail.CheckedChanged
        Moral(EditorIndex).bool(18) = chkJail.Checked
    End Sub

    Private Sub ChkIsBossArena_CheckedChanged(sender As Object, e As EventArgs) Handles chkIsBossArena.CheckedChanged
        Moral(EditorIndex).bool(19) = chkIsBossArena.Checked
    End Sub

    Private Sub ChkRespawnMap_CheckedChanged(sender As Object, e As EventArgs) Handles chkRespawnMap.CheckedChanged
        Moral(EditorIndex).bool(20) = chkRespawnMap.Checked
    End Sub

    Private Sub chkCity_CheckedChanged(sender As Object, e As EventArgs) Handles chkCity.CheckedChanged
        Moral(EditorIndex).bool(21) = chkCity.Checked
    End Sub

    Private Sub chkParty_CheckedChanged(sender As Object, e As EventArgs) Handles chkParty.CheckedChanged
        Moral(EditorIndex).bool(22) = chkParty.Checked
    End Sub

    Private Sub chkNoProjectileCost_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoProjectileCost.CheckedChanged
        Moral(EditorIndex).bool(23) = chkNoProjectileCost.Checked
    End Sub

    Private Sub cmbRanking_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRanking.SelectedIndexChanged
        ' The zero-based SelectedIndex is stored as is, so the first ranking entry is saved as 0
        ' and an empty selection as -1.
        Moral(EditorIndex).int(1) = cmbRanking.SelectedIndex
    End Sub

    Private Sub chkTrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkTrade.CheckedChanged
        Moral(EditorIndex).bool(24) = chkTrade.Checked
    End Sub

    Private Sub chkDungeon_CheckedChanged(sender As Object, e As EventArgs) Handles chkDungeon.CheckedChanged
        Moral(EditorIndex).bool(25) = chkDungeon.Checked
    End Sub

    Private Sub chkCanWarp_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanWarp.CheckedChanged
        ' Warp and buff permissions are stored in named allow fields, not in numbered bool slots.
        Moral(EditorIndex).allow.warp = chkCanWarp.Checked
    End Sub

    Private Sub chkCanCastBuff_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanCastBuff.CheckedChanged
        Moral(EditorIndex).allow.canCastBuff = chkCanCastBuff.Checked
    End Sub

End Class
