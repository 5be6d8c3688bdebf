''' <summary>
''' Edits one spell record in place: each handler copies its control's value into Spell(EditorIndex)
''' the moment it changes, so the array holds the on-screen state and saving needs no gathering
''' step. List clicks run SpellEditorInit, and Save and Close go through SaveEditorData with
''' EDITOR_SPELL. Plain settings are fields set by name, while the later ones go into the Int and
''' Bool arrays keyed by MySpellInt and MySpellBool members. Every handler returns while EditorIndex
''' is 0, and combo handlers also skip SelectedIndex -1, so nothing is written without a chosen
''' record and a real row.
''' </summary>
Public Class frmSpell

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Differs from cmdClose_Click only in the True second argument; saving behaviour lives in
        ' SaveEditorData.
        SaveEditorData(EDITOR_SPELL, True, False)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        SaveEditorData(EDITOR_SPELL, False, False)
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        ' Click is raised by the mouse, not by code setting SelectedIndex, so the rename handler
        ' below can restore the selection without reloading the form.
        SpellEditorInit()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If EditorIndex = 0 Then Return
        ' The selected row is remembered because RemoveAt on it leaves the list with no selection.
        ' For example, naming record 3 " Fire " stores "Fire" and rewrites row 2 as "3: Fire".
        Dim tmpIndex As Integer = lstIndex.SelectedIndex
        Spell(EditorIndex).Name = Trim(txtName.Text)
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, String.Format("{0}: {1}", EditorIndex, Spell(EditorIndex).Name))
        lstIndex.SelectedIndex = tmpIndex
    End Sub

    Private Sub txtESName_TextChanged(sender As Object, e As EventArgs) Handles txtESName.TextChanged
        If EditorIndex = 0 Then Return
        ' ESName and Desc are stored exactly as typed, unlike Name, which is trimmed.
        Spell(EditorIndex).ESName = txtESName.Text
    End Sub

    Private Sub txtDesc_TextChanged(sender As Object, e As EventArgs) Handles txtDesc.TextChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Desc = txtDesc.Text
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        ' A cleared combo reports -1 and raises this event, and the guard keeps that out of Type.
        ' Otherwise the stored number is the row position, so the first row stores 0 and the rows
        ' must stay in the order the Type values use.
        If EditorIndex = 0 Or cmbType.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Type = cmbType.SelectedIndex
    End Sub

    Private Sub scrlMP_ValueChanged(sender As Object, e As EventArgs) Handles scrlMP.ValueChanged
        If EditorIndex = 0 Then Return
        ' MPCost comes from a scroll bar, whose Value is an Integer, while HPCost below comes from
        ' a NumericUpDown, whose Decimal Value is converted on assignment.
        Spell(EditorIndex).MPCost = scrlMP.Value
    End Sub

    Private Sub numHPCost_ValueChanged(sender As Object, e As EventArgs) Handles numHPCost.ValueChanged
        If EditorIndex = 0 Then Return
        ' Each step of the spinner writes at once, so the record never holds a value the control
        ' did not show.
        Spell(EditorIndex).HPCost = numHPCost.Value
    End Sub

    Private Sub scrlLevel_ValueChanged(sender As Object, e As EventArgs) Handles scrlLevel.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).LevelReq = scrlLevel.Value
    End Sub

    Private Sub scrlAccess_ValueChanged(sender As Object, e As EventArgs) Handles scrlAccess.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).AccessReq = scrlAccess.Value
    End Sub

    Private Sub cmbClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClass.SelectedIndexChanged
        If EditorIndex = 0 Or cmbClass.SelectedIndex < 0 Then Return
        ' ClassReq is the row position of cmbClass, so reordering or inserting classes in that
        ' combo shifts which class every saved number means.
        Spell(EditorIndex).ClassReq = cmbClass.SelectedIndex
    End Sub

    Private Sub scrlCast_ValueChanged(sender As Object, e As EventArgs) Handles scrlCast.ValueChanged
        If EditorIndex = 0 Then Return
        ' CastTime and CDTime are separate scroll bars written independently; neither handler
        ' checks one against the other.
        Spell(EditorIndex).CastTime = scrlCast.Value
    End Sub

    Private Sub scrlCool_ValueChanged(sender As Object, e As EventArgs) Handles scrlCool.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).CDTime = scrlCool.Value
    End Sub

    Private Sub scrlIcon_ValueChanged(sender As Object, e As EventArgs) Handles scrlIcon.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Icon = scrlIcon.Value
    End Sub

    Private Sub scrlMap_ValueChanged(sender As Object, e As EventArgs) Handles scrlMap.ValueChanged
        If EditorIndex = 0 Then Return
        ' Map, X, Y and Dir are each written alone when their own control moves, so after the map
        ' changes the record keeps the old X and Y until those bars are moved too.
        Spell(EditorIndex).Map = scrlMap.Value
    End Sub

    Private Sub scrlX_ValueChanged(sender As Object, e As EventArgs) Handles scrlX.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).X = scrlX.Value
    End Sub

    Private Sub scrlY_ValueChanged(sender As Object, e As EventArgs) Handles scrlY.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Y = scrlY.Value
    End Sub

    Private Sub scrlDir_ValueChanged(sender As Object, e As EventArgs) Handles scrlDir.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Dir = scrlDir.Value
    End Sub

    Private Sub numVital_ValueChanged(sender As Object, e As EventArgs) Handles numVital.ValueChanged
        If EditorIndex = 0 Then Return
        ' Vital is a NumericUpDown value converted from Decimal on assignment, like the other num
        ' controls here.
        Spell(EditorIndex).Vital = numVital.Value
    End Sub

    Private Sub cmbFrame_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFrame.SelectedIndexChanged
        If EditorIndex = 0 Or cmbFrame.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Frame = cmbFrame.SelectedIndex
    End Sub

    Private Sub cmbBuffType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuffType.SelectedIndexChanged
        If EditorIndex = 0 Or cmbBuffType.SelectedIndex < 0 Then Return
        Spell(EditorIndex).BuffType = cmbBuffType.SelectedIndex
    End Sub

    Private Sub cmbStat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStat.SelectedIndexChanged
        If EditorIndex = 0 Or cmbStat.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Stat = cmbStat.SelectedIndex
    End Sub

    Private Sub cmbCase_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCase.SelectedIndexChanged
        If EditorIndex = 0 Or cmbCase.SelectedIndex < 0 Then Return
        ' Cases, like the other combo fields, stores the row position, so the combo's row order is
        ' the meaning of each stored number.
        Spell(EditorIndex).Cases = cmbCase.SelectedIndex
    End Sub

    Private Sub chkElementBased_CheckedChanged(sender As Object, e As EventArgs) Handles chkElementBased.CheckedChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).ElementBased = chkElementBased.Checked
    End Sub

    Private Sub chkClassBasic_CheckedChanged(sender As Object, e As EventArgs) Handles chkClassBasic.CheckedChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).ClassBasic = chkClassBasic.Checked
    End Sub

    Private Sub chkCastWalking_CheckedChanged(sender As Object, e As EventArgs) Handles chkCastWalking.CheckedChanged
        If EditorIndex = 0 Then Return
        ' Each check box writes its Checked state directly, so the record flips on every click
        ' with no confirm step.
        Spell(EditorIndex).CastWalking = chkCastWalking.Checked
    End Sub

    Private Sub scrlDuration_ValueChanged(sender As Object, e As EventArgs) Handles scrlDuration.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Duration = scrlDuration.Value
    End Sub

    Private Sub scrlInterval_ValueChanged(sender As Object, e As EventArgs) Handles scrlInterval.ValueChanged
        If EditorIndex = 0 Then Return
        ' Duration and Interval are stored as raw scroll values, with no check that the interval
        ' fits inside the duration.
        Spell(EditorIndex).Interval = scrlInterval.Value
    End Sub

    Private Sub scrlRange_ValueChanged(sender As Object, e As EventArgs) Handles scrlRange.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Range = scrlRange.Value
    End Sub

    Private Sub scrlNext_ValueChanged(sender As Object, e As EventArgs) Handles scrlNext.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).NextRank = scrlNext.Value
    End Sub

    Private Sub scrlUses_ValueChanged(sender As Object, e As EventArgs) Handles scrlUses.ValueChanged
        If EditorIndex = 0 Then Return
        ' NextRank and NextUses are set independently, so a rank can be chosen while its use count
        ' stays at its previous value.
        Spell(EditorIndex).NextUses = scrlUses.Value
    End Sub

    Private Sub scrlMaxMob_ValueChanged(sender As Object, e As EventArgs) Handles scrlMaxMob.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).MaxMob = scrlMaxMob.Value
    End Sub

    Private Sub chkAOE_CheckedChanged(sender As Object, e As EventArgs) Handles chkAOE.CheckedChanged
        If EditorIndex = 0 Then Return
        ' The AoE flag and the AoE size are separate fields: unchecking the box keeps the size
        ' number in the record, ready for when it is checked again.
        Spell(EditorIndex).IsAoE = chkAOE.Checked
    End Sub

    Private Sub scrlAOE_ValueChanged(sender As Object, e As EventArgs) Handles scrlAOE.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).AoE = scrlAOE.Value
    End Sub

    Private Sub scrlAnimCast_ValueChanged(sender As Object, e As EventArgs) Handles scrlAnimCast.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).CastAnim = scrlAnimCast.Value
    End Sub

    Private Sub scrlAnim_ValueChanged(sender As Object, e As EventArgs) Handles scrlAnim.ValueChanged
        If EditorIndex = 0 Then Return
        ' CastAnim and SpellAnim are distinct fields fed by separate scroll bars, so the cast and
        ' hit animations can differ.
        Spell(EditorIndex).SpellAnim = scrlAnim.Value
    End Sub

    Private Sub scrlStun_ValueChanged(sender As Object, e As EventArgs) Handles scrlStun.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).StunDuration = scrlStun.Value
    End Sub

    Private Sub cmbProjectil_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjectil.SelectedIndexChanged
        If EditorIndex = 0 Or cmbProjectil.SelectedIndex < 0 Then Return
        ' Int is an array keyed by MySpellInt members, and the member picks the slot. Each control
        ' needs its own member, or two controls would silently overwrite the same slot.
        Spell(EditorIndex).Int(MySpellInt.Projectil) = cmbProjectil.SelectedIndex
    End Sub

    Private Sub numEffectChance_ValueChanged(sender As Object, e As EventArgs) Handles numEffectChance.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.EffectChance) = numEffectChance.Value
    End Sub

    Private Sub chkMaster_CheckedChanged(sender As Object, e As EventArgs) Handles chkMaster.CheckedChanged
        If EditorIndex = 0 Then Return
        ' This flag goes into the Bool array, while cmbMaster writes Int(MySpellInt.Master), so
        ' the check box and the combo never overwrite each other even though they share the name
        ' Master.
        Spell(EditorIndex).Bool(MySpellBool.Master) = chkMaster.Checked
    End Sub

    Private Sub cmbMaster_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMaster.SelectedIndexChanged
        If EditorIndex = 0 Or cmbMaster.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.Master) = cmbMaster.SelectedIndex
    End Sub

    Private Sub cmbMasterCard_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMasterCard.SelectedIndexChanged
        If EditorIndex = 0 Or cmbMasterCard.SelectedIndex < 0 Then Return
        ' Like every combo slot here, MasterCard stores the row position, not an id read from the
        ' row's text.
        Spell(EditorIndex).Int(MySpellInt.MasterCard) = cmbMasterCard.SelectedIndex
    End Sub

    Private Sub cmbAchievement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAchievement.SelectedIndexChanged
        If EditorIndex = 0 Or cmbAchievement.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.Achievement) = cmbAchievement.SelectedIndex
    End Sub

    Private Sub cmbSpellLink_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSpellLink.SelectedIndexChanged
        If EditorIndex = 0 Or cmbSpellLink.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.SpellLink) = cmbSpellLink.SelectedIndex
    End Sub

    Private Sub cmbFrameCast_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFrameCast.SelectedIndexChanged
        If EditorIndex = 0 Or cmbFrameCast.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.frame_cast) = cmbFrameCast.SelectedIndex
    End Sub

    Private Sub numChanceValue_ValueChanged(sender As Object, e As EventArgs) Handles numChanceValue.ValueChanged
        If EditorIndex = 0 Then Return
        ' ChanceValue and ChanceType are separate slots written by separate controls; the value is
        ' stored whatever type is chosen.
        Spell(EditorIndex).Int(MySpellInt.ChanceValue) = numChanceValue.Value
    End Sub

    Private Sub cmbChanceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbChanceType.SelectedIndexChanged
        If EditorIndex = 0 Or cmbChanceType.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.ChanceType) = cmbChanceType.SelectedIndex
    End Sub

    Private Sub numMasterAP_ValueChanged(sender As Object, e As EventArgs) Handles numMasterAP.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.MasterAP) = numMasterAP.Value
    End Sub

    Private Sub cmbMasterStar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMasterStar.SelectedIndexChanged
        If EditorIndex = 0 Or cmbMasterStar.SelectedIndex < 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.MasterStar) = cmbMasterStar.SelectedIndex
    End Sub

    Private Sub cmbDamageCount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDamageCount.SelectedIndexChanged
        If EditorIndex = 0 Or cmbDamageCount.SelectedIndex < 0 Then Return
        ' DamageCount stores the row position, so the first row stores 0 and the combo's rows must
        ' stay in count order.
        Spell(EditorIndex).Int(MySpellInt.DamageCount) = cmbDamageCount.SelectedIndex
    End Sub

    Private Sub numProjectilCost_ValueChanged(sender As Object, e As EventArgs) Handles numProjectilCost.ValueChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Int(MySpellInt.ProjectilCost) = numProjectilCost.Value
    End Sub

    Private Sub numStopDuration_ValueChanged(sender As Object, e As EventArgs) Handles numStopDuration.ValueChanged
        If EditorIndex = 0 Then Return
        ' StopDuration, like the other num slots, is the Decimal spinner value converted to the
        ' slot's type.
        Spell(EditorIndex).Int(MySpellInt.StopDuration) = numStopDuration.Value
    End Sub

    Private Sub chkCutGrass_CheckedChanged(sender As Object, e As EventArgs) Handles chkCutGrass.CheckedChanged
        If EditorIndex = 0 Then Return
        ' Bool is keyed by MySpellBool members the same way Int is keyed by MySpellInt, so each
        ' check box needs its own member.
        Spell(EditorIndex).Bool(MySpellBool.CutGrass) = chkCutGrass.Checked
    End Sub

    Private Sub chkDirBased_CheckedChanged(sender As Object, e As EventArgs) Handles chkDirBased.CheckedChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Bool(MySpellBool.dir_based) = chkDirBased.Checked
    End Sub

    Private Sub chkCanUseWithTools_CheckedChanged(sender As Object, e As EventArgs) Handles chkCanUseWithTools.CheckedChanged
        If EditorIndex = 0 Then Return
        Spell(EditorIndex).Bool(MySpellBool.canUseWithTools) = chkCanUseWithTools.Checked
    End Sub
End Class
