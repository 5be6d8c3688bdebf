''' <summary>
''' A Windows Forms map editor window that turns button clicks, option changes and control values
''' into shared editor state and module-level editor calls. Each attribute option passes a key,
''' usually its own caption, to ClearAttributeDialogue. btnSaveAttribute_Click and
''' scrlAttributes_Scroll later branch by comparing SelectAttribute with those same captions, so a
''' caption and its matching Case stay paired. The topo, water and color options share one scroll
''' bar whose value cmdTopoDrill_Click commits to one of three editor globals. A timer redraws the
''' editor map, and Save sends the map before setting the ToggleUI and GettingMap flags.
''' </summary>
Public Class frmMap

    Private Sub picBackSelect_MouseDown(sender As Object, e As MouseEventArgs)
        ' The raw button and the pixel position inside the tile picker go unchanged to
        ' MapEditorChooseTile, which works out the tile selection from them.
        MapEditorChooseTile(e.Button, e.X, e.Y)
    End Sub

    Private Sub picBackSelect_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)


    End Sub

    Private Sub pnlBack_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' The map is sent before ToggleUI and GettingMap change, so anything that reads those flags
    ''' sees them only after MapEditorSend has returned.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        MapEditorSend()
        ToggleUI = True
        GettingMap = True

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' MapEditorCancel runs only on a Yes answer; No leaves the editor open with its unsaved
        ' edits in place.
        If MsgBox("¿Quieres salir sin guardar los cambios?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then MapEditorCancel()
    End Sub

    ''' <summary>
    ''' The attribute panel always starts hidden, but ToggleUI is cleared only when the form is
    ''' already visible at load.
    ''' </summary>
    Private Sub frmEditor_Map_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        pnlAttributes.Visible = False
        If Visible Then ToggleUI = False
    End Sub

    ''' <summary>
    ''' One scroll value is read three ways, checked in the order water, color, then topo. Water
    ''' shows the number as is. Color gets its name from getColorsByNum, which fills type_text by
    ''' reference. Otherwise it indexes MapTopo, so the scroll range must stay inside that array.
    ''' For example, value 2 in color mode shows "Color: " followed by whatever getColorsByNum
    ''' returns for 2.
    ''' </summary>
    Private Sub scrlTopoDrill_Scroll(sender As System.Object, e As System.EventArgs) Handles scrlTopoDrill.ValueChanged
        Dim numType_tmp As Integer = scrlTopoDrill.Value
        Dim type_text As String = ""

        If optWater.Checked Then
            lblTopoDrill.Text = "comboSlot: " & numType_tmp
        ElseIf optColor.Checked Then
            getColorsByNum(numType_tmp, type_text)
            lblTopoDrill.Text = "Color: " & type_text
        Else
            lblTopoDrill.Text = "comboSlot: " & MapTopo(numType_tmp).Name
        End If
    End Sub

    Private Sub btnProperties_Click(sender As System.Object, e As System.EventArgs) Handles btnProperties.Click
        frmMap_Settings.Visible = True
    End Sub

    Private Sub btnClearAttribute_Click(sender As System.Object, e As System.EventArgs) Handles btnClearAttribute.Click
        MapEditorClearAttribs()
    End Sub

    ''' <summary>
    ''' The value goes to exactly one global, checked in the same order as the label handler: water
    ''' first, then color, else topo reward. Both panels are then hidden, which closes the dialogue.
    ''' </summary>
    Private Sub cmdTopoDrill_Click(sender As System.Object, e As System.EventArgs) Handles cmdTopoDrill.Click
        If optWater.Checked Then
            EditorWaterType = scrlTopoDrill.Value
        ElseIf optColor.Checked Then
            EditorColorType = scrlTopoDrill.Value
        Else
            EditorTopoReward = scrlTopoDrill.Value
        End If

        pnlAttributes.Visible = False
        fraTopoDrill.Visible = False
    End Sub


    Private Sub btnClearLayer_Click(sender As System.Object, e As System.EventArgs)
        MapEditorClearTopos()
    End Sub

    ''' <summary>
    ''' Nothing is drawn while the form is hidden or its window state is not Normal, so minimized
    ''' and maximized windows skip both draws. Each tick draws the screen first and the attributes
    ''' second.
    ''' </summary>
    Private Sub tmrMap_Tick(sender As System.Object, e As System.EventArgs) Handles tmrMap.Tick
        If Visible Then
            If Me.WindowState = FormWindowState.Normal Then
                DrawEditorMap_Screen()
                DrawEditorMap_Atributes()
            End If
        End If
    End Sub

    Private Sub tabLayers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tabLayers.SelectedIndexChanged
        Dim i As Long = tabLayers.SelectedIndex
        i = i
    End Sub

    ''' <summary>
    ''' This runs on both check and uncheck, unlike most handlers here, and passes "Blocked" rather
    ''' than its caption. Setting the scroll to 0 raises ValueChanged, and so refreshes the label,
    ''' only when the value was not already 0.
    ''' </summary>
    Private Sub optTopo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optTopo.CheckedChanged
        ClearAttributeDialogue("Blocked")
        pnlAttributes.Visible = True
        fraTopoDrill.Visible = True
        scrlTopoDrill.Value = 0
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on the option that is cleared as well as the one that is checked, so
    ''' the Checked test keeps a deselected option from resetting the dialogue.
    ''' </summary>
    Private Sub optNPCSpawn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optNPCSpawn.CheckedChanged
        If optNPCSpawn.Checked Then
            ClearAttributeDialogue(optNPCSpawn.Text)
        End If
    End Sub

    Private Sub optWarp_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optWarp.CheckedChanged
        If optWarp.Checked Then
            ClearAttributeDialogue(optWarp.Text)
        End If
    End Sub

    Private Sub optItem_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optItem.CheckedChanged
        If optItem.Checked Then
            ClearAttributeDialogue(optItem.Text)
        End If
        ' The map item drawing runs whether the option was checked or unchecked.
        EditorMap_DrawMapItem()
    End Sub

    Private Sub optNPCAvoid_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optNPCAvoid.CheckedChanged
        ' Any change to this option, in either direction, hides the attribute panel.
        pnlAttributes.Visible = False
    End Sub

    Private Sub optResource_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optResource.CheckedChanged
        If optResource.Checked Then
            ClearAttributeDialogue(optResource.Text)
        End If
        ' The panel is shown after the Checked test, so it also becomes visible when this option
        ' is being cleared.
        pnlAttributes.Visible = True
    End Sub

    Private Sub optBank_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optBank.CheckedChanged
        If optBank.Checked Then
            ClearAttributeDialogue(optBank.Text)
        End If
    End Sub

    Private Sub optShop_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optShop.CheckedChanged
        If optShop.Checked Then
            ClearAttributeDialogue(optShop.Text)
        End If
    End Sub

    Private Sub optHeal_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optHeal.CheckedChanged
        If optHeal.Checked Then
            ClearAttributeDialogue(optHeal.Text)
        End If
    End Sub

    Private Sub optTrap_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optTrap.CheckedChanged
        If optTrap.Checked Then
            ClearAttributeDialogue(optTrap.Text)
        End If
        ' Like the resource handler, this shows the panel on uncheck too.
        pnlAttributes.Visible = True
    End Sub

    Private Sub optSlide_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optSlide.CheckedChanged
        If optSlide.Checked Then
            ClearAttributeDialogue(optSlide.Text)
        End If

    End Sub

    Private Sub optEnvinroment_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optEnvinroment.CheckedChanged
        If optEnvinroment.Checked Then
            ClearAttributeDialogue(optEnvinroment.Text)
        End If
    End Sub

    Private Sub optLight_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optLight.CheckedChanged
        If optLight.Checked Then
            ClearAttributeDialogue(optLight.Text)
        End If
    End Sub

    Private Sub optSound_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optSound.CheckedChanged
        If optSound.Checked Then
            ClearAttributeDialogue(optSound.Text)
        End If
    End Sub

    ''' <summary>
    ''' The key is the literal "Blocked", the same one the topo, water, color and restriction
    ''' handlers pass.
    ''' </summary>
    Private Sub optBlocked_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optBlocked.CheckedChanged
        If optBlocked.Checked Then
            ClearAttributeDialogue("Blocked")
        End If
    End Sub

    ''' <summary>
    ''' Each click flips the eyedropper flag, so a second click turns it off.
    ''' </summary>
    Private Sub btnEyeDroper_Click(sender As Object, e As EventArgs) Handles btnEyeDroper.Click
        EyeDroper = Not EyeDroper
    End Sub

    Private Sub optCondition_CheckedChanged(sender As Object, e As EventArgs) Handles optCondition.CheckedChanged
        If optCondition.Checked Then
            ClearAttributeDialogue(optCondition.Text)
        End If
    End Sub

    Private Sub optObject_CheckedChanged(sender As Object, e As EventArgs) Handles optObject.CheckedChanged
        If optObject.Checked Then
            ClearAttributeDialogue(optObject.Text)
        End If
    End Sub

    ''' <summary>
    ''' SelectAttribute is matched as a string against the option captions, so only the listed
    ''' attributes write anything. Bank, Blocked and the other unlisted keys change no field, and
    ''' each unassigned Data field keeps its earlier value. Combo indexes get +1 for NPC spawn,
    ''' shop, item and heal. With that offset, the first entry is stored as 1 and an empty selection
    ''' (-1) is stored as 0. Condition, slide, object and OX store the raw zero-based index, so an
    ''' empty selection stores -1.
    ''' </summary>
    Private Sub btnSaveAttribute_Click(sender As Object, e As EventArgs) Handles btnSaveAttribute.Click
        Select Case SelectAttribute
            Case optResource.Text
                MapEditorData.Data1 = scrlAttributes.Value
                MapEditorData.Data2 = numAttributes.Value
            Case optCondition.Text
                MapEditorData.Data1 = scrlAttributes.Value
                MapEditorData.Data2 = cmbAttributes.SelectedIndex

            Case optNPCSpawn.Text
                ' For example, choosing the third NPC in the list (index 2) stores Data1 = 3,
                ' while the second combo's index is stored without an offset.
                MapEditorData.Data1 = cmbAttributes.SelectedIndex + 1
                MapEditorData.Data2 = cmbAttributes2.SelectedIndex

            Case optShop.Text
                MapEditorData.Data1 = cmbAttributes.SelectedIndex + 1

            Case optSlide.Text
                MapEditorData.Data1 = cmbAttributes.SelectedIndex

            Case optSound.Text
                MapEditorData.Data1 = numAttributes.Value
                MapEditorData.Data4 = txtAttributes.Text

            Case optTrap.Text
                MapEditorData.Data1 = numAttributes.Value

            Case optItem.Text
                MapEditorData.Data1 = cmbAttributes.SelectedIndex + 1
                MapEditorData.Data2 = numAttributes.Value

            Case optHeal.Text
                MapEditorData.Data1 = cmbAttributes.SelectedIndex + 1
                MapEditorData.Data2 = numAttributes.Value

            Case optObject.Text
                MapEditorData.Data1 = scrlAttributes.Value
                MapEditorData.Data2 = cmbAttributes.SelectedIndex
                MapEditorData.Data3 = cmbAttributes2.SelectedIndex
            Case optEnvinroment.Text
                MapEditorData.Data1 = scrlAttributes.Value

            Case optWarp.Text
                MapEditorData.Data1 = scrlAttributes.Value
                MapEditorData.Data4 = txtAttributes.Text

            Case optLight.Text
                MapEditorData.Data1 = scrlAttributes.Value
                MapEditorData.Data4 = txtAttributes.Text

            Case optKey.Text
                MapEditorData.Data1 = scrlAttributes.Value
                MapEditorData.Data2 = numAttributes.Value

            Case optDialogue.Text
                MapEditorData.Data4 = txtAttributes.Text
            Case optOX.Text
                MapEditorData.Data1 = cmbAttributes.SelectedIndex
        End Select
    End Sub

    ''' <summary>
    ''' Only the Scroll event refreshes this label, so a value set in code is not reflected until
    ''' the user scrolls. Each Case indexes its own table with the raw scroll value.
    ''' </summary>
    Private Sub scrlAttributes_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlAttributes.Scroll
        Select Case SelectAttribute
            Case optResource.Text
                lblAttributes.Text = String.Format("Resource: {0}", Resource(scrlAttributes.Value).Name)

            Case optCondition.Text
                lblAttributes.Text = "Condition: #" & scrlAttributes.Value & " " & Condition(scrlAttributes.Value).Name

            Case optObject.Text
                lblAttributes.Text = "#" & scrlAttributes.Value & " " & Language(0).Text(scrlAttributes.Value).Message

            Case optEnvinroment.Text
                lblAttributes.Text = String.Format("#{0}", scrlAttributes.Value)

            Case optWarp.Text
                lblAttributes.Text = String.Format("Map #{0}", scrlAttributes.Value)

            Case optLight.Text
                ' The label is left unchanged whenever NotValid(value, 35) is true, and the Light
                ' lookup is skipped.
                If NotValid(scrlAttributes.Value, 35) Then Exit Sub
                lblAttributes.Text = String.Format("Light #{0} {1}", scrlAttributes.Value, Light(scrlAttributes.Value).Name)

            Case optKey.Text
                lblAttributes.Text = String.Format("Item #{0} {1}", scrlAttributes.Value, Item(scrlAttributes.Value).Name)
        End Select
    End Sub

    Private Sub optWater_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optWater.CheckedChanged
        ' Unlike the topo and color handlers, this one acts only when the form is visible and the
        ' option is checked, so setting it during load or unchecking it does nothing.
        If Visible And optWater.Checked Then
            ClearAttributeDialogue("Blocked")
            pnlAttributes.Visible = True
            fraTopoDrill.Visible = True
            scrlTopoDrill.Value = 0
        End If
    End Sub

    Private Sub optColor_CheckedChanged(sender As Object, e As EventArgs) Handles optColor.CheckedChanged
        ' The same reset as topo: "Blocked" key, both panels shown, and the scroll set back to 0
        ' on any change.
        ClearAttributeDialogue("Blocked")
        pnlAttributes.Visible = True
        fraTopoDrill.Visible = True
        scrlTopoDrill.Value = 0
    End Sub

    Private Sub optRestriction_CheckedChanged(sender As Object, e As EventArgs) Handles optRestriction.CheckedChanged
        If optRestriction.Checked Then
            ClearAttributeDialogue("Blocked")
        End If
    End Sub

    Private Sub optKey_CheckedChanged(sender As Object, e As EventArgs) Handles optKey.CheckedChanged
        If optKey.Checked Then
            ClearAttributeDialogue(optKey.Text)
        End If
    End Sub

    Private Sub optDialogue_CheckedChanged(sender As Object, e As EventArgs) Handles optDialogue.CheckedChanged
        If optDialogue.Checked Then
            ClearAttributeDialogue(optDialogue.Text)
        End If
    End Sub

    Private Sub optOX_CheckedChanged(sender As Object, e As EventArgs) Handles optOX.CheckedChanged
        If optOX.Checked Then
            ClearAttributeDialogue(optOX.Text)
        End If
    End Sub

    Private Sub BtnToggleUI_Click(sender As Object, e As EventArgs) Handles btnToggleUI.Click
        ' The UI flag flips only while the editor is visible, so clicks on a hidden form have no
        ' effect.
        If Visible Then ToggleUI = Not ToggleUI
    End Sub

    Private Sub optPvPFree_CheckedChanged(sender As Object, e As EventArgs) Handles optPvPFree.CheckedChanged
        If optPvPFree.Checked Then
            ClearAttributeDialogue(optPvPFree.Text)
        End If
    End Sub

    Private Sub rdbNpcSprite_CheckedChanged(sender As Object, e As EventArgs) Handles rdbNpcSprite.CheckedChanged
        ' This follows the same pattern as the other options, using the button's caption as the
        ' dialogue key.
        If rdbNpcSprite.Checked Then
            ClearAttributeDialogue(rdbNpcSprite.Text)
        End If
    End Sub
End Class
