' These are the item editor's event handlers. Each one copies a control's value into the Item
' record picked by EditorIndex and refreshes the control's caption label. Most handlers reject
' indices 0 and above 2000 before touching Item. The type combo also switches which frames are
' shown and moves the item's node in tvwList to the group whose index equals the new type. Drawing
' goes through EditorItem_DrawIcon and EditorItem_DrawPaperdoll, and a timer keeps the icon and
' window title current. Save, cancel and delete are handed to SaveEditorData, ClearItem and
' ItemEditorInit.
Imports SFML.Graphics
Imports SFML.System

Partial Class frmItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles both ValueChanged and Scroll, so a single drag step can run this twice; every run
    ''' rewrites the same value, so repeating it is harmless.
    ''' </summary>
    Private Sub scrlPic_Scroll(sender As Object, e As EventArgs) Handles scrlPic.ValueChanged, scrlPic.Scroll
        Dim scrl As HScrollBar

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        scrl = scrlPic

        lblPic.Text = String.Format("Pic: {0}", scrl.Value)
        ' The picture number is stored before the range check below, so an out-of-range value is
        ' still saved on the item; only the icon redraw is skipped.
        Item(EditorIndex).Pic = CUShort(scrlPic.Value)

        ' Only the redraw depends on this NotValid check against the picture count in
        ' GraphicFiles(8).
        If NotValid(scrl.Value, GraphicFiles(8).Max) Then Exit Sub

        EditorItem_DrawIcon()

        scrl = Nothing

    End Sub

    Private Sub cmbBind_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBind.SelectedIndexChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' The combo position is stored as the bind code itself, so the order of cmbBind's entries
        ' must match the numeric codes.
        Item(EditorIndex).BindType = CByte(cmbBind.SelectedIndex)
    End Sub

    Private Sub cmbMType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMType.SelectedIndexChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        Item(EditorIndex).MType = cmbMType.SelectedIndex
    End Sub

    Private Sub scrlAnim_Scroll(sender As Object, e As EventArgs) Handles scrlAnim.ValueChanged

        Try

            If NotValid(EditorIndex, 2000) Then Exit Sub

            Dim newValue As UShort = CUShort(scrlAnim.Value)

            ' A value of 0 is labelled "Vacio"; any other value names the matching animation, e.g.
            ' 5 gives "Anim: #5 " followed by Animation(5).Name.
            lblAnim.Text = String.Format("Anim: #{0} {1}", newValue, IIf(newValue > 0, Animation(newValue).Name, "Vacio"))

            Item(EditorIndex).Animation = CUShort(scrlAnim.Value)

        Catch ex As Exception

            ' Any exception is passed to GetExceptionInfo instead of propagating out of the event
            ' handler.
            GetExceptionInfo(ex, "", False)

        End Try

    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged

        Try

            If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

            'Set labels n stuff
            fraSpell.Visible = False
            ' All type-specific frames are hidden and chkStackable is shown first, so each case
            ' below only has to turn on what it needs.
            fraVitals.Visible = False
            fraEquipment.Visible = False
            fraWarp.Visible = False
            chkStackable.Visible = True

            Select Case cmbType.SelectedIndex
                ' Types 1 to 16 show equipment and vitals and force stacking off. For example,
                ' choosing type 5 unchecks chkStackable, which through chkStackable_CheckedChanged
                ' writes Stackable = False to the item.
                Case 1 To 16

                    fraEquipment.Visible = True
                    chkStackable.Checked = False
                    chkStackable.Visible = False
                    fraVitals.Visible = True

                ' These types show the same two frames as 1 to 16 but leave chkStackable visible
                ' and unchanged.
                Case 17, 22, 27

                    fraVitals.Visible = True
                    fraEquipment.Visible = True

                Case 23

                    fraWarp.Visible = True

                Case 20, 21, 34

                    fraSpell.Visible = True

                ' Any other type ends with every frame hidden and the stackable box still visible.
                Case Else

                    fraVitals.Visible = False
                    fraEquipment.Visible = False
                    fraWarp.Visible = False
                    fraSpell.Visible = False

            End Select

            ' Visibility is refreshed before this check, so re-selecting the current type updates
            ' the layout but leaves the item and the tree alone.
            With Item(EditorIndex)
                'stop the index changed event triggering if it hasn't changed.
                If (.Type = cmbType.SelectedIndex) Then Exit Sub

                .Type = CByte(cmbType.SelectedIndex)

                ' Only a selected child node is moved; top-level group nodes have no Parent and
                ' are skipped.
                If IsNothing(tvwList.SelectedNode) Then Exit Sub

                If Not IsNothing(tvwList.SelectedNode.Parent) Then

                    ' Group nodes are matched to types by position, so a child whose parent index
                    ' differs from the new type belongs in another group.
                    If .Type <> tvwList.SelectedNode.Parent.Index Then

                        'stale out of range index
                        Dim normalIndex = .Type
                        ' If no group exists for the new type, the type stays saved but the node
                        ' is not moved.
                        If tvwList.Nodes.Count - 1 < .Type Then Exit Sub

                        'adding a child node to itemlist
                        tvwList.Nodes.Item(.Type).Nodes.Add(EditorIndex.ToString, $"#{EditorIndex} {.Name}", .Pic - 1, .Pic - 1)
                        'remove the previous parent node
                        tvwList.Nodes(tvwList.SelectedNode.Parent.Index).Nodes(tvwList.SelectedNode.Index).Remove()

                        ' The moved node is the last child of its new group, so selecting index
                        ' Count - 1 re-selects it. For example, if group 3 had 7 children, the
                        ' item lands at index 7.
                        tvwList.SelectedNode = tvwList.Nodes(CInt(normalIndex)).Nodes(tvwList.Nodes(CInt(normalIndex)).Nodes.Count - 1)

                    End If

                End If

            End With

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Private Sub cmbClassReq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
    cmbClassReq.SelectedIndexChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' A nonzero entry checks the box. If Checked actually changes, chkClassReq_CheckedChanged
        ' fires and writes 1 or 0 back for the same class.
        If Item(EditorIndex).ClassReq(cmbClassReq.SelectedIndex) = 0 Then
            chkClassReq.Checked = False
        Else
            chkClassReq.Checked = True
        End If
    End Sub

    Private Sub scrlVitalMod_Scroll(sender As Object, e As EventArgs) Handles _
    scrlVitalMod.ValueChanged

        If NotValid(EditorIndex, 2000) Then Exit Sub
        ' Type 22 uses this scrollbar to pick a projectile, stored in Data1. Every other type
        ' writes a vital bonus.
        Select Case Item(EditorIndex).Type
            Case 22
                lblVitalMod.Text = "Projectile: " & Projectil(scrlVitalMod.Value).Name
                Item(EditorIndex).Data1 = CUShort(scrlVitalMod.Value)

            Case Else
                lblVitalMod.Text = "Vital Mod: " & scrlVitalMod.Value
                ' The slot written follows cmbVitalMode; cmbVitalType_SelectedIndexChanged loads
                ' that slot back into the scrollbar when the mode changes.
                Item(EditorIndex).VitalMode(cmbVitalMode.SelectedIndex) = scrlVitalMod.Value

        End Select

    End Sub

    Private Sub scrlSpell_Scroll(sender As Object, e As EventArgs) Handles scrlSpell.ValueChanged, scrlSpell.Scroll
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' Types 20 and 34 pick a spell, and type 21 picks a crafting recipe. The name shows "None"
        ' when the entry's trimmed name is empty.
        Select Case cmbType.SelectedIndex()
            Case 20, 34

                If Len(Trim(Spell(scrlSpell.Value).Name)) > 0 Then
                    lblSpellName.Text = "Name: " & Trim(Spell(scrlSpell.Value).Name)

                Else
                    lblSpellName.Text = "Name: None"

                End If

                lblSpell.Text = "Spell: " & scrlSpell.Value

            Case 21

                If Len(Trim(Crafting(scrlSpell.Value).Name)) > 0 Then
                    lblSpellName.Text = "Name: " & Trim(Crafting(scrlSpell.Value).Name)
                Else
                    lblSpellName.Text = "Name: None"

                End If

                lblSpell.Text = "Recipe: " & scrlSpell.Value

        End Select

        ' Data1 is written for every type, including those whose labels were not updated above.
        Item(EditorIndex).Data1 = CUShort(scrlSpell.Value)

    End Sub

    Private Sub cmbTool_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTool.SelectedIndexChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        Item(EditorIndex).Tool = CByte(cmbTool.SelectedIndex)

    End Sub

    Private Sub scrlSpeed_Scroll(sender As Object, e As EventArgs) Handles scrlSpeed.ValueChanged, scrlSpeed.Scroll
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' The scrollbar holds milliseconds: a value of 1500 shows "1.5 sec", and the raw 1500 is
        ' stored in Speed.
        lblSpeed.Text = "Speed: " & (scrlSpeed.Value / 1000) & " sec"
        Item(EditorIndex).Speed = CInt(scrlSpeed.Value)
    End Sub

    Private Sub scrlPaperdoll_Scroll(sender As Object, e As EventArgs) Handles _
    scrlPaperdoll.ValueChanged, scrlPaperdoll.Scroll
        Dim scrl As HScrollBar
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        scrl = scrlPaperdoll
        lblPaperDoll.Text = String.Format("Paperdoll: {0}", scrl.Value)
        ' The sprite is stored first so that EditorItem_DrawPaperdoll draws the new choice.
        Item(EditorIndex).Paperdoll.sprite = CUShort(scrl.Value)

        EditorItem_DrawPaperdoll()

        scrl = Nothing

    End Sub

    Private Sub scrlAddStr_Scroll(sender As Object, e As EventArgs) Handles scrlAddStr.ValueChanged
        lblAddStr.Text = String.Format("{0}: {1}", GetText(30, Nothing), scrlAddStr.Value)
        ' Add_Stat slots used by these handlers: 1 Str, 2 End, 3 Spr, 4 Will, 5 Int, 6 Agi. Some
        ' captions come from GetText ids instead of fixed text.
        Item(EditorIndex).Add_Stat(1) = CUShort(scrlAddStr.Value)
    End Sub

    Private Sub scrlAddWill_Scroll(sender As Object, e As EventArgs) Handles scrlAddWill.ValueChanged
        lblAddWill.Text = "+Will: " & scrlAddWill.Value
        Item(EditorIndex).Add_Stat(4) = CUShort(scrlAddWill.Value)
    End Sub

    Private Sub scrlAddEnd_Scroll(sender As Object, e As EventArgs) Handles scrlAddEnd.ValueChanged
        lblAddEnd.Text = "+End: " & scrlAddEnd.Value
        Item(EditorIndex).Add_Stat(2) = CUShort(scrlAddEnd.Value)
    End Sub

    Private Sub scrlAddInt_Scroll(sender As Object, e As EventArgs) Handles scrlAddInt.ValueChanged
        lblAddInt.Text = String.Format("{0}: {1}", GetText(34, Nothing), scrlAddInt.Value)
        Item(EditorIndex).Add_Stat(5) = CUShort(scrlAddInt.Value)
    End Sub

    Private Sub scrlAddSpr_Scroll(sender As Object, e As EventArgs) Handles scrlAddSpr.ValueChanged
        lblAddSpr.Text = String.Format("{0}: {1}", GetText(32, Nothing), scrlAddSpr.Value)
        Item(EditorIndex).Add_Stat(3) = CUShort(scrlAddSpr.Value)
    End Sub

    Private Sub scrlAddAgi_Scroll(sender As Object, e As EventArgs) Handles scrlAddAgi.ValueChanged
        lblAddAgi.Text = String.Format("{0}: {1}", GetText(33, Nothing), scrlAddAgi.Value)
        Item(EditorIndex).Add_Stat(6) = CUShort(scrlAddAgi.Value)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Save and Cancel both call SaveEditorData for editor 1 and differ only in the second
        ' argument.
        SaveEditorData(1, True, False)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        SaveEditorData(1, False, False)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If NotValid(EditorIndex, 2000) Then Exit Sub

        ' The slot is cleared first, then the editor is re-initialised through ItemEditorInit(0).
        ClearItem(EditorIndex)

        ItemEditorInit(0)
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        With Item(EditorIndex)
            ' The name is stored trimmed, and the tree text below uses that trimmed value.
            .Name = Trim(txtName.Text)
            If IsNothing(tvwList.SelectedNode) Then Exit Sub

            If Not IsNothing(tvwList.SelectedNode.Parent) Then
                ' Only nodes with a numeric key, which are item entries, are renamed. The text
                ' takes the form "#12 Sword $50", with the price from GetSalePrice.
                If IsNumeric(tvwList.Nodes(tvwList.SelectedNode.Parent.Index).Nodes(tvwList.SelectedNode.Index).Name) Then

                    tvwList.Nodes(tvwList.SelectedNode.Parent.Index).Nodes(tvwList.SelectedNode.Index).Text = String.Format("#{0} {1} ${2}", EditorIndex, .Name, .GetSalePrice)

                End If

            End If

        End With

    End Sub

    Private Sub lstIndex_Click(sender As Object, e As EventArgs)
        ItemEditorInit(0)
    End Sub

    Private Sub picPaperdoll_Paint(sender As Object, e As PaintEventArgs) Handles picPaperdoll.Paint
    End Sub

    Private Sub frmEditor_Item_Load(sender As Object, e As EventArgs)
        ' The picture and paperdoll scrollbar limits come from the counts in GraphicFiles(8) and
        ' GraphicFiles(7); the animation limit is fixed at 255.
        scrlPic.Maximum = CInt(GraphicFiles(8).Max)
        scrlAnim.Maximum = 255

        scrlPaperdoll.Maximum = CInt(GraphicFiles(7).Max)

    End Sub

    Private Sub txtDesc_TextChanged(sender As Object, e As EventArgs) Handles txtDesc.TextChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' Whitespace-only text is stored as an empty description.
        If Len(Trim(txtDesc.Text)) > 0 Then
            Item(EditorIndex).Desc = Trim(txtDesc.Text)
        Else
            Item(EditorIndex).Desc = ""
        End If
    End Sub

    Public Function getBitmapFromPixel(tex As Texture, nVec As Vector2) As Drawing.Bitmap
        ' The texture is copied into a CPU-side image so its pixels can be read one by one.
        Dim img = tex.CopyToImage
        Dim bmp As New Drawing.Bitmap(nVec.x, nVec.y)
        Try
            For x = 1 To nVec.x - 1
                For y = 1 To nVec.y - 1
                    ' Pixels with alpha 0 are not written and keep the new Bitmap's default value;
                    ' visible pixels are converted through SFMLToBitmap.
                    If img.GetPixel(x, y).A <> 0 Then bmp.SetPixel(x, y, SFMLToBitmap(img.GetPixel(x, y)))
                Next
            Next
        Catch ex As Exception
            ' On error a message box is shown, and the partly filled bitmap is still returned.
            MsgBox(ex.ToString)
        End Try
        Return bmp
    End Function

    Private Sub tmrDrawPicPaperdoll_Tick(sender As Object, e As EventArgs) Handles tmrPaperdoll.Tick

        ' The icon is redrawn only while the form is visible and in its normal window state; the
        ' title is updated on every tick.
        If Me.Visible And Me.WindowState = FormWindowState.Normal Then
            EditorItem_DrawIcon()
        End If

        ' The title reads Item(EditorIndex).Name on every tick, with no EditorIndex range check.
        Me.Text = String.Format("{0} - ItemEditor: #{1} {2}", "DarkStory Online", EditorIndex, Item(EditorIndex).Name)

    End Sub

    Private Sub chkStackable_CheckedChanged(sender As Object, e As EventArgs) Handles chkStackable.CheckedChanged
        Item(EditorIndex).Stackable = chkStackable.Checked
    End Sub

    Private Sub chkOverol_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverol.CheckedChanged
        ' The check state is stored as 1 or 0.
        Item(EditorIndex).Overol = CInt(IIf(chkOverol.Checked, 1, 0))
    End Sub

    Private Sub scrlProjectil_Scroll(sender As Object, e As EventArgs) Handles scrlProjectil.ValueChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        lblProjectil.Text = "Projectil: " & Projectil(scrlProjectil.Value).Name
        Item(EditorIndex).ProjecTil = CUShort(scrlProjectil.Value)
    End Sub

    Private Sub scrlPaperwidth_Scroll(sender As Object, e As EventArgs) Handles scrlPaperwidth.ValueChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' The label shows the paperdoll texture's width divided by 64, e.g. a 256-pixel-wide sheet
        ' shows 4. It only updates when a paperdoll is selected.
        If scrlPaperdoll.Value > 0 Then lblPaperwidth.Text = "pWidth: " & scrlPaperwidth.Value & " " & (PaperDollGFX(scrlPaperdoll.Value).Size.X / 64)
        Item(EditorIndex).paperWidth = CByte(scrlPaperwidth.Value)
    End Sub

    Private Sub chkProjectil_CheckedChanged(sender As Object, e As EventArgs) Handles chkProjectil.CheckedChanged
        If chkProjectil.Checked = False Then
            ' This writes 0 or 1 into ProjecTil, the same field scrlProjectil fills with a
            ' projectile number, so whichever control changes last decides the value.
            Item(EditorIndex).ProjecTil = CByte(0)
        Else
            Item(EditorIndex).ProjecTil = CByte(1)
        End If
    End Sub

    Private Sub scrlWarpX_Scroll(sender As Object, e As EventArgs) Handles scrlWarpX.ValueChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        lblWarpX.Text = "X: " & scrlWarpX.Value
        ' CByte raises an overflow for values above 255, and these warp handlers have no Try
        ' block.
        Item(EditorIndex).WarpX = CByte(scrlWarpX.Value)
    End Sub

    Private Sub scrlWarpY_Scroll(sender As Object, e As EventArgs) Handles scrlWarpY.ValueChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        lblWarpY.Text = String.Format("Y: {0}", scrlWarpY.Value)
        Item(EditorIndex).WarpY = CByte(scrlWarpY.Value)
    End Sub

    Private Sub scrlWarpMap_Scroll(sender As Object, e As EventArgs) Handles scrlWarpMap.ValueChanged

        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        lblWarpMap.Text = String.Format("Map: {0}", scrlWarpMap.Value)
        ' The map number is stored with CUShort, so it can go above the byte range used for X and
        ' Y.
        Item(EditorIndex).WarpMap = CUShort(scrlWarpMap.Value)

    End Sub

    Private Sub chkClassReq_CheckedChanged(sender As Object, e As EventArgs) Handles chkClassReq.CheckedChanged
        If chkClassReq.Checked Then
            ' The flag goes into the class slot currently selected in cmbClassReq.
            Item(EditorIndex).ClassReq(cmbClassReq.SelectedIndex) = 1
        Else
            Item(EditorIndex).ClassReq(cmbClassReq.SelectedIndex) = 0
        End If
    End Sub

    Private Sub chkHair_CheckedChanged(sender As Object, e As EventArgs) Handles chkHair.CheckedChanged
        If chkHair.Checked = False Then
            Item(EditorIndex).isHair = CByte(0)
        Else
            Item(EditorIndex).isHair = CByte(1)
        End If
    End Sub

    Private Sub numDamage_ValueChanged(sender As Object, e As EventArgs) Handles numDamage.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        ' The damage value is stored in Data2, while Data1 is used by the spell and projectile
        ' pickers.
        Item(EditorIndex).Data2 = CInt(numDamage.Value)

    End Sub

    Private Sub numHP_ValueChanged(sender As Object, e As EventArgs) Handles numHP.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        Item(EditorIndex).HPBonus = CUShort(numHP.Value)

    End Sub

    Private Sub numMP_ValueChanged(sender As Object, e As EventArgs) Handles numMP.ValueChanged
        If EditorIndex = 0 Or EditorIndex > 2000 Then Exit Sub

        Item(EditorIndex).MPBonus = CUShort(numMP.Value)

    End Sub


    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        If Len(txtSearch.Text) > 0 Then
        Else
        End If
    End Sub

    Private Sub cmbPaperdollPos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
    cmbPaperdollPos.SelectedIndexChanged
        If scrlPaperdoll.Value > 0 Then
            ' The preview is redrawn only when a paperdoll is selected, so changing the position
            ' with no sprite draws nothing.
            EditorItem_DrawPaperdoll()
        End If
    End Sub

    Private Sub cmbVitalType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbVitalMode.SelectedIndexChanged

        ' Assigning Value raises scrlVitalMod.ValueChanged when the value differs, which refreshes
        ' the label and writes the same value back to this slot.
        scrlVitalMod.Value = Item(EditorIndex).VitalMode(cmbVitalMode.SelectedIndex)

    End Sub

    Private Sub numSlot_ValueChanged(sender As Object, e As EventArgs) Handles numSlot.ValueChanged

        ' The value is truncated to an Integer and stored in amount, without the EditorIndex check
        ' the other handlers use.
        Item(EditorIndex).amount = CInt(numSlot.Value)

    End Sub

    Public Function ResizeIcon(tempImage As Drawing.Image, cropIcon As Byte) As Drawing.Image
        ' The source is wrapped in a new Bitmap, and a 32x32 canvas receives the chosen frame.
        Dim bmp As New Drawing.Bitmap(tempImage)
        Dim cropImage As New Drawing.Bitmap(32, 32)

        Dim g = Drawing.Graphics.FromImage(cropImage)
        ' The source is drawn shifted left by 32 × cropIcon at its own width and a height of 32.
        ' For example, cropIcon 2 starts drawing at x = -64, so source columns 64 to 95 fill the
        ' result.
        g.DrawImage(bmp, -32 * cropIcon, 0, tempImage.Width, 32)

        ResizeIcon = cropImage

    End Function

End Class
