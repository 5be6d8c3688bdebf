' Editor form handlers that write each control's value straight into Npc(EditorIndex) as soon as
' the control changes, so the in-memory entry always matches what is on screen. Clicking lstIndex
' or deleting calls NpcEditorInit. Save and Cancel both end in SaveEditorData(2, ...) and differ
' only in the second argument. The spell controls share skillIndex to pick the slot being edited.
' The drop controls pick their slot from lstDrop, and a timer redraws the previews.
Imports ORPGCore

Partial Public Class frmNpc
    Inherits System.Windows.Forms.Form

#Region "Button & other controls"
    ''' <summary>
    ''' Bound to ValueChanged, so setting scrlSprite.Value from code also runs this handler and
    ''' writes into the current entry.
    ''' </summary>
    Private Sub scrlSprite_Scroll(sender As Object, e As EventArgs) Handles scrlSprite.ValueChanged
        lblSprite.Text = "Sprite: " & scrlSprite.Value
        EditorNpc_DrawSprite()
        Npc(EditorIndex).Int(NpcInt.Sprite) = scrlSprite.Value
    End Sub

    Private Sub cmbBehavior_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBehaviour.SelectedIndexChanged
        Npc(EditorIndex).Behaviour = cmbBehaviour.SelectedIndex
    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged
        Npc(EditorIndex).Category = cmbCategory.SelectedIndex
    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs) Handles lstIndex.Click
        NpcEditorInit()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveEditorData(2, True, False)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Delete does nothing unless NotValid accepts EditorIndex against MAX_NPC. After ClearNpc,
        ' NpcEditorInit runs again so the controls show the cleared entry.
        If NotValid(EditorIndex, MAX_NPC) Then Exit Sub

        ClearNpc(EditorIndex)

        NpcEditorInit()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        SaveEditorData(2, False, False)
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Dim tmpindex As Integer, editorSubstring As String

        ' List position n-1 holds entry n. Renaming entry 3 of a boss to "Goblin" replaces
        ' position 2 with "3: (Boss)Goblin". The selection is saved first and restored afterwards,
        ' because removing and reinserting the item changes it.
        If EditorIndex = 0 Or EditorIndex > 500 Then Exit Sub

        tmpindex = lstIndex.SelectedIndex
        editorSubstring = IIf(Npc(EditorIndex).Bool(NpcBool.Boss) = True, "(Boss)", "")
        Npc(EditorIndex).Name = Trim$(txtName.Text)
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, String.Format("{0}: {1}{2}", EditorIndex, editorSubstring, Npc(EditorIndex).Name))
        lstIndex.SelectedIndex = tmpindex
    End Sub

    Private Sub txtAttackSay_TextChanged(sender As Object, e As EventArgs) Handles txtAttackSay.TextChanged
        Npc(EditorIndex).AttackSay = txtAttackSay.Text
    End Sub

    Private Sub txtLevel_TextChanged(sender As Object, e As EventArgs) Handles txtLevel.TextChanged
        ' Level is stored only for non-empty numeric text. Val then CInt rounds, so "12.6" becomes
        ' 13.
        If Len(txtLevel.Text) > 0 Then
            If IsNumeric(txtLevel.Text) Then Npc(EditorIndex).Int(NpcInt.Level) = CInt(Val(txtLevel.Text))
        End If
    End Sub

    Private Sub scrlSpell_Scroll(sender As Object, e As EventArgs) Handles scrlSpell.ValueChanged, scrlSpell.Scroll
        ' skillIndex picks which spell slot scrlSpellNum edits. Setting scrlSpellNum.Value fires
        ' its handler, which refreshes the labels and writes the same value back.
        skillIndex = scrlSpell.Value
        fraSpell.Text = "Spell - " & skillIndex
        scrlSpellNum.Value = Npc(EditorIndex).Spell(skillIndex)
    End Sub

    Private Sub scrlSpellNum_Scroll(sender As Object, e As EventArgs) Handles scrlSpellNum.ValueChanged, scrlSpellNum.Scroll
        lblSpellNum.Text = "Num: " & scrlSpellNum.Value

        ' A spell number of 0 means no spell, so the Spell array is not read for it.
        If scrlSpellNum.Value > 0 Then
            lblSpellName.Text = String.Format("Spell: {0}", Trim$(Spell(scrlSpellNum.Value).Name))
        Else
            lblSpellName.Text = "Spell: None"
        End If

        Npc(EditorIndex).Spell(skillIndex) = scrlSpellNum.Value
    End Sub

    Private Sub frmEditor_NPC_Load(sender As Object, e As EventArgs)
    End Sub

    Private Sub numHealth_ValueChanged(sender As Object, e As EventArgs) Handles numHealth.ValueChanged
        Npc(EditorIndex).Int(NpcInt.HP) = Convert.ToInt32(numHealth.Value)
    End Sub

    Private Sub numDamage_ValueChanged(sender As Object, e As EventArgs) Handles numDamage.ValueChanged
        Npc(EditorIndex).Int(NpcInt.Damage) = Convert.ToInt32(numDamage.Value)
    End Sub

    Private Sub numFire_ValueChanged(sender As Object, e As EventArgs) Handles numFire.ValueChanged
        ' Element values are narrowed to Int16, so the numeric control's range must fit Int16 or
        ' Convert throws.
        Npc(EditorIndex).Element(Elements.Fire) = Convert.ToInt16(numFire.Value)
    End Sub

    Private Sub numHerb_ValueChanged(sender As Object, e As EventArgs) Handles numHerb.ValueChanged
        Npc(EditorIndex).Element(Elements.Nature) = Convert.ToInt16(numHerb.Value)
    End Sub

    Private Sub numIce_ValueChanged(sender As Object, e As EventArgs) Handles numIce.ValueChanged
        Npc(EditorIndex).Element(Elements.Ice) = Convert.ToInt16(numIce.Value)
    End Sub

    Private Sub numExp_ValueChanged(sender As Object, e As EventArgs) Handles numExp.ValueChanged
        Npc(EditorIndex).Int(NpcInt.Exp) = Convert.ToInt32(numExp.Value)
    End Sub

    Private Sub cmbAnimation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAnimation.SelectedIndexChanged
        Npc(EditorIndex).Int(NpcInt.Animation) = cmbAnimation.SelectedIndex
    End Sub

    Private Sub numSpawnSecs_ValueChanged(sender As Object, e As EventArgs) Handles numSpawnSecs.ValueChanged
        Npc(EditorIndex).Int(NpcInt.SpawnTime) = Convert.ToInt32(numSpawnSecs.Value)
    End Sub

    Private Sub chkList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkList.SelectedValueChanged
        ' Checklist item a maps to Bool(a + 1), so item 0 sets Bool(1). Every item's state is
        ' copied on each change, not only the one clicked.
        For a = 0 To chkList.Items.Count - 1
            Npc(EditorIndex).Bool(a + 1) = chkList.GetItemChecked(a)
        Next
    End Sub

    Private Sub numRange_ValueChanged(sender As Object, e As EventArgs) Handles numRange.ValueChanged
        Npc(EditorIndex).Range = Convert.ToByte(numRange.Value)
    End Sub

    Private Sub numValue_ValueChanged(sender As Object, e As EventArgs) Handles numValue.ValueChanged
        ' Drop list position i edits drop slot i + 1. With nothing selected, SelectedIndex is -1
        ' and the value goes to slot 0.
        Npc(EditorIndex).DropItemValue(lstDrop.SelectedIndex + 1) = Convert.ToUInt16(numValue.Value)
    End Sub

    Private Sub tmrGraphics_Tick(sender As Object, e As EventArgs) Handles tmrGraphics.Tick
        ' Preview drawing happens only while the form is visible and InGame is set.
        If Me.Visible = False Then Exit Sub

        If InGame Then
            EditorNpc_DrawItem()
            EditorNpc_DrawDeathAnimation()
            EditorNpc_DrawSprite()
        End If
    End Sub

    Private Sub lstDrop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDrop.SelectedIndexChanged
        UpdateNpcDrop()
    End Sub

    Private Sub numChance_ValueChanged(sender As Object, e As EventArgs) Handles numChance.ValueChanged
        ' The label shows the drop chance as 1 in N, as a percentage. A value of 4 gives "25.00%",
        ' and 3 gives "33.33%". A value of 0 skips the division and shows "Chance:".
        Dim DropChance = Convert.ToUInt16(numChance.Value)
        Npc(EditorIndex).DropChance(lstDrop.SelectedIndex + 1) = DropChance
        If numChance.Value > 0 Then
            Label7.Text = String.Format("{0}%", Format(100 / Npc(EditorIndex).DropChance(lstDrop.SelectedIndex + 1), "##,##0.00"))
        Else
            Label7.Text = "Chance:"
        End If
    End Sub

    Private Sub cmbItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbItem.SelectedIndexChanged
        ' The item's combo index is stored as the item number, so combo position 0 is stored as 0.
        Npc(EditorIndex).DropItem(lstDrop.SelectedIndex + 1) = cmbItem.SelectedIndex
    End Sub

    Private Sub cmbCardNum_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCardNum.SelectedIndexChanged
        Npc(EditorIndex).cardId = cmbCardNum.SelectedIndex
    End Sub

    Private Sub numCardDrop_ValueChanged(sender As Object, e As EventArgs) Handles numCardDrop.ValueChanged
        Npc(EditorIndex).CardDrop = Convert.ToUInt16(numCardDrop.Value)
    End Sub

    Private Sub scrlMoveSpeed_Scroll(sender As Object, e As EventArgs) Handles scrlMoveSpeed.ValueChanged, scrlMoveSpeed.Scroll
        lblMoveSpeed.Text = String.Format("MoveSpeed: {0}ms", scrlMoveSpeed.Value)
        Npc(EditorIndex).Int(NpcInt.MoveSpeed) = scrlMoveSpeed.Value
    End Sub

    Private Sub cmbPlayerVar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRequireVar.SelectedIndexChanged
        Npc(EditorIndex).RequireVar = cmbRequireVar.SelectedIndex
    End Sub

    Private Sub txtSearch_TextChanged_1(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Dim searchStr As String
        Dim i As Integer

        ' Empty search text exits, leaving the selection unchanged.
        If Not Len(txtSearch.Text) > 0 Then Exit Sub

        ' The match ignores case. InStr returns 0 for no match. Every matching item is selected in
        ' turn, so the last match in the list stays selected.
        For i = 0 To lstIndex.Items.Count - 1
            searchStr = CStr(lstIndex.Items(i))
            If InStr(searchStr.ToLower, txtSearch.Text.ToLower) <> 0 Then
                lstIndex.SelectedItem = searchStr
            End If
        Next
    End Sub

    Private Sub txtAttackSound_TextChanged(sender As Object, e As EventArgs) Handles txtAttackSound.TextChanged
        Npc(EditorIndex).AttackSound = txtAttackSound.Text
    End Sub

    Private Sub chkInmortal_CheckedChanged(sender As Object, e As EventArgs) Handles chkInmortal.CheckedChanged
        ' This checkbox writes its own Bool flag directly, apart from the checklist loop above.
        Npc(EditorIndex).Bool(NpcBool.Inmortal) = chkInmortal.Checked
    End Sub

#End Region

End Class
