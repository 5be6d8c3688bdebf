''' <summary>
''' Edits GUI window definitions held in GUIWindow and the button entries in Buttons that those
''' windows point to. EditorIndex selects the window. GUIIndex selects one of its button slots, and
''' each slot holds an index into Buttons. Almost every handler writes its control's value straight
''' into GUIWindow(EditorIndex) or into Buttons(GUIWindow(EditorIndex).button(GUIIndex)), so edits
''' change the in-memory data at once. Because button fields live in Buttons rather than in the
''' window, two slots holding the same number edit one shared entry. Saving and closing both go
''' through SaveEditorData.
''' </summary>
Public Class frmEditor_UI

    ''' <summary>
    ''' Save and Close both call SaveEditorData with EDITOR_GUI and differ only in the second
    ''' argument, which is True here and False in cmdClose_Click.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveEditorData(EDITOR_GUI, True, False)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        SaveEditorData(EDITOR_GUI, False, False)
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Dim sTemp As Long

        ' EditorIndex 0 means no window is loaded, and continuing would call RemoveAt(-1).
        If EditorIndex = 0 Then Exit Sub

        ' Removing the list entry can drop the list's selection, so the index is kept here and put
        ' back at the end.
        sTemp = lstIndex.SelectedIndex

        GUIWindow(EditorIndex).Name = Trim(txtName.Text)

        ' List position i-1 shows window i; for EditorIndex 3 the entry at position 2 becomes "3:
        ' " followed by the trimmed name.
        lstIndex.Items.RemoveAt(EditorIndex - 1)
        lstIndex.Items.Insert(EditorIndex - 1, CStr(EditorIndex) & ": " & GUIWindow(EditorIndex).Name)

        lstIndex.SelectedIndex = CInt(sTemp)
    End Sub

    Private Sub scrlButtons_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrlButtons.ValueChanged, scrlButtons.Scroll
        ' GUIIndex must be set before the lookup below, because every button handler reads it to
        ' find the slot it edits.
        GUIIndex = scrlButtons.Value
        Me.fraButton.Text = "Button - " & CStr(GUIIndex)

        ' Assigning the controls below raises their own changed handlers. Those handlers write
        ' each value back into this same entry, so loading a slot leaves its data as it was.
        With Buttons(GUIWindow(EditorIndex).button(GUIIndex))
            scrlGUIButtonPic.Value = .PicNum
            ' Assigning this also raises scrlGUIButton_Scroll, which recolours lblUse and writes
            ' the same number back into the slot.
            scrlGUIButton.Value = GUIWindow(EditorIndex).button(GUIIndex)
            scrlGUIButtonX.Value = .X
            scrlGUIButtonY.Value = .Y
            txtGUIButtonWidth.Text = CStr(.Width)
            txtGUIButtonHeight.Text = CStr(.Height)
            txtSound.Text = .Sound
            chkFlipHorizontal.Checked = .FlipHorizontal
            chkFlipVertical.Checked = .flipV
            txtButtonName.Text = .Name
            txtButtonColor.Text = .Color
        End With
    End Sub

    Private Sub scrlGUIButton_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlGUIButton.Scroll, scrlGUIButton.ValueChanged
        Me.lblGUIButton.Text = String.Format("Button: {0}", scrlGUIButton.Value)

        ' The colour is decided from the entry the newly selected index names, before the slot is repointed
        ' below. Red means that entry already has a width.
        If Buttons(scrlGUIButton.Value).Width > 0 Then
            Me.lblUse.ForeColor = Color.Red
        Else
            Me.lblUse.ForeColor = Color.Green
        End If

        ' Repointing the slot does not reload the other button controls. They keep showing the
        ' previous entry's values until scrlButtons moves, and any edit made before that is
        ' written into the newly chosen entry.
        GUIWindow(EditorIndex).button(GUIIndex) = scrlGUIButton.Value
    End Sub

    Private Sub scrlGUIButtonPic_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlGUIButtonPic.Scroll, scrlGUIButtonPic.ValueChanged
        ' The width and height labels update only when the picture number is within
        ' GraphicFiles(MyTexture.Button).Max; otherwise they keep their old text. PicNum is stored
        ' in every case, including 0.
        If scrlGUIButtonPic.Value > 0 Then
            Me.lblGUIButtonPic.Text = "Pic: " & CStr(scrlGUIButtonPic.Value)
            If scrlGUIButtonPic.Value <= GraphicFiles(MyTexture.Button).Max Then
                Me.lblButtonWidth.Text = "Width(" & CStr(Tex_Buttons(scrlGUIButtonPic.Value).Size.X) & ")"
                Me.lblButtonHeight.Text = "Height(" & CStr(Tex_Buttons(scrlGUIButtonPic.Value).Size.Y) & ")"
            End If
        Else
            Me.lblGUIButtonPic.Text = "Pic: 0"
        End If

        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).PicNum = scrlGUIButtonPic.Value

    End Sub

    Private Sub scrlGUIButtonX_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlGUIButtonX.ValueChanged
        ' Values of 0 or below show as "X: 0", but the raw value is still stored.
        If scrlGUIButtonX.Value > 0 Then
            Me.lblGUIButtonX.Text = "X: " & CStr(scrlGUIButtonX.Value)
        Else
            Me.lblGUIButtonX.Text = "X: 0"
        End If

        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).X = scrlGUIButtonX.Value

    End Sub


    Private Sub scrlGUISprite_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlGUISprite.ValueChanged
        ' Unlike the button picture, a number above GraphicFiles(MyTexture.UI).Max returns before
        ' storing, so pic keeps its previous value.
        If scrlGUISprite.Value > GraphicFiles(MyTexture.UI).Max Then Exit Sub

        If scrlGUISprite.Value > 0 Then
            Me.lblGUISprite.Text = "Pic: " & CStr(scrlGUISprite.Value)
            ' A missing texture also returns before pic is assigned, so that number is not stored
            ' either.
            If IsNothing(Tex_UI(scrlGUISprite.Value).graphic.texture) Then Exit Sub
            Me.lblGUIWidth.Text = "Width (" & CStr(Tex_UI(scrlGUISprite.Value).graphic.texture.Size.X) & ")"
            Me.lblGUIHeight.Text = "Height (" & CStr(Tex_UI(scrlGUISprite.Value).graphic.texture.Size.Y) & ")"
        Else
            Me.lblGUISprite.Text = "Pic: 0"
        End If

        GUIWindow(EditorIndex).pic = scrlGUISprite.Value

    End Sub

    Private Sub scrlUI_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlUI.ValueChanged
        ' Type is stored as the raw scroll value; only the label treats 0 as None.
        If scrlUI.Value > 0 Then
            Me.lblUI.Text = "Type: " & CStr(scrlUI.Value)
        Else
            Me.lblUI.Text = "Type: None"
        End If

        GUIWindow(EditorIndex).Type = scrlUI.Value
    End Sub

    Private Sub scrlGUIButtonY_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlGUIButtonY.ValueChanged
        If scrlGUIButtonY.Value > 0 Then
            Me.lblGUIButtonY.Text = "Y: " & CStr(scrlGUIButtonY.Value)
        Else
            Me.lblGUIButtonY.Text = "Y: 0"
        End If

        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Y = scrlGUIButtonY.Value

    End Sub

    Private Sub lstIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstIndex.Click
        ' Reloading is tied to Click rather than SelectedIndexChanged. Because of this, the code
        ' setting SelectedIndex in txtName_TextChanged does not trigger a reload.
        GUIEditorInit()
    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
        ' Only non-empty numeric text is stored. For example, "12abc" fails IsNumeric and the
        ' window keeps its old Max until the box holds a number again.
        If Len(txtMax.Text) > 0 Then
            If IsNumeric(txtMax.Text) Then
                GUIWindow(EditorIndex).Max = Val(txtMax.Text)
            End If
        End If
    End Sub

    Private Sub txtGUIWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGUIWidth.TextChanged
        If Len(txtGUIWidth.Text) > 0 Then
            If IsNumeric(txtGUIWidth.Text) Then
                GUIWindow(EditorIndex).Width = Val(txtGUIWidth.Text)
            End If
        End If
    End Sub

    Private Sub txtGUIHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGUIHeight.TextChanged
        If Len(txtGUIHeight.Text) > 0 Then
            If IsNumeric(txtGUIHeight.Text) Then
                GUIWindow(EditorIndex).Height = Val(txtGUIHeight.Text)
            End If
        End If
    End Sub

    Private Sub chkGUIVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGUIVisible.CheckedChanged
        ' Checkbox handlers like this one copy Checked straight into the window with no guard on
        ' EditorIndex.
        GUIWindow(EditorIndex).IsVisible = chkGUIVisible.Checked
    End Sub

    Private Sub txtGUIButtonWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGUIButtonWidth.TextChanged
        If Len(txtGUIButtonWidth.Text) > 0 Then
            If IsNumeric(txtGUIButtonWidth.Text) Then
                Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Width = Val(txtGUIButtonWidth.Text)
            End If
        End If
    End Sub

    Private Sub txtGUIButtonHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGUIButtonHeight.TextChanged
        If Len(txtGUIButtonHeight.Text) > 0 Then
            If IsNumeric(txtGUIButtonHeight.Text) Then
                Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Height = Val(txtGUIButtonHeight.Text)
            End If
        End If
    End Sub

    Private Sub chkDrag_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDrag.CheckedChanged
        GUIWindow(EditorIndex).Drag = chkDrag.Checked
    End Sub

    Private Sub chkPress_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPress.CheckedChanged
        GUIWindow(EditorIndex).Press = chkPress.Checked
    End Sub

    Private Sub chkUP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUP.CheckedChanged
        GUIWindow(EditorIndex).Up = chkUP.Checked
    End Sub

    Private Sub lstSound_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstSound.SelectedIndexChanged
        ' The chosen name is copied into txtSound, and txtSound_TextChanged stores it into the
        ' button entry.
        txtSound.Text = lstSound.Items(lstSound.SelectedIndex).ToString
    End Sub

    Private Sub txtSound_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSound.TextChanged
        ' Sound is written only for EditorIndex 1 to 255. Blank or whitespace-only text is stored
        ' as "None" instead of an empty string.
        If (EditorIndex) = 0 Or (EditorIndex) > 255 Then Exit Sub
        If Len(Trim(txtSound.Text)) > 0 Then
            Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Sound = Trim(txtSound.Text)
        Else
            Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Sound = "None"
        End If
    End Sub

    Private Sub frmEditor_GUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This caps the slot numbers scrlButtons can select, and so the values GUIIndex can take.
        scrlButtons.Maximum = 50
    End Sub

    Private Sub numCloseX_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numCloseX.ValueChanged
        ' The numeric value is assigned without rounding or range checks beyond the control's own
        ' limits.
        GUIWindow(EditorIndex).CloseX = numCloseX.Value
    End Sub

    Private Sub numCloseY_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numCloseY.ValueChanged
        GUIWindow(EditorIndex).CloseY = numCloseY.Value
    End Sub

    Private Sub cmbScreenPosition_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbScreenPosition.SelectedIndexChanged
        ' SelectedIndex is stored as is, so it is -1 when nothing is selected.
        GUIWindow(EditorIndex).ScreenPosition = cmbScreenPosition.SelectedIndex
    End Sub

    Private Sub numUIX_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numUIX.ValueChanged
        ' X2 and X always receive the same number here, so after any change both fields hold the
        ' value shown in numUIX.
        GUIWindow(EditorIndex).X2 = numUIX.Value
        GUIWindow(EditorIndex).X = GUIWindow(EditorIndex).X2
    End Sub

    Private Sub numUIY_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numUIY.ValueChanged
        ' Same pairing as numUIX: Y2 and Y are set together.
        GUIWindow(EditorIndex).Y2 = numUIY.Value
        GUIWindow(EditorIndex).Y = GUIWindow(EditorIndex).Y2
    End Sub

    Private Sub chkEscape_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEscape.CheckedChanged
        GUIWindow(EditorIndex).Escape = chkEscape.Checked
    End Sub

    Private Sub cmbUIName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbUIName.SelectedIndexChanged
        ' The UI name is stored as a list position, not text, so reordering cmbUIName's items
        ' changes what stored values refer to.
        GUIWindow(EditorIndex).UIName = cmbUIName.SelectedIndex
    End Sub

    Private Sub chkFlipHorizontal_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFlipHorizontal.CheckedChanged
        ' Like the other button setters, this writes into whatever Buttons entry the current slot
        ' points to, which other slots may share.
        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).FlipHorizontal = Me.chkFlipHorizontal.Checked
    End Sub

    Private Sub txtButtonName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtButtonName.TextChanged
        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Name = txtButtonName.Text
    End Sub

    Private Sub txtButtonColor_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtButtonColor.TextChanged
        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).Color = txtButtonColor.Text
    End Sub

    Private Sub chkFlipVertical_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFlipVertical.CheckedChanged
        Buttons(GUIWindow(EditorIndex).button(GUIIndex)).flipV = Me.chkFlipVertical.Checked
    End Sub

    Private Sub NumDefaultX_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numDefaultX.ValueChanged
        ' The default position fields are separate from X, X2, Y and Y2, and nothing here links
        ' them.
        GUIWindow(EditorIndex).defaultX = numDefaultX.Value
    End Sub

    Private Sub NumDefaultY_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numDefaultY.ValueChanged
        GUIWindow(EditorIndex).defaultY = numDefaultY.Value
    End Sub

    Private Sub CmbDefaultScreenPosition_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDefaultScreenPosition.SelectedIndexChanged
        ' As with cmbScreenPosition, the stored value is the combo's item position.
        GUIWindow(EditorIndex).defaultScreenPosition = Me.cmbDefaultScreenPosition.SelectedIndex
    End Sub

    Private Sub chkZoom_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkZoom.CheckedChanged
        GUIWindow(EditorIndex).Zoom = Me.chkZoom.Checked
    End Sub

    Private Sub chkBlockMovement_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBlockMovement.CheckedChanged
        ' The block flags sit in a nested member of the window, and each checkbox sets one of
        ' them.
        GUIWindow(EditorIndex).block.movement = Me.chkBlockMovement.Checked
    End Sub

    Private Sub chkBlockCast_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBlockCast.CheckedChanged
        GUIWindow(EditorIndex).block.cast = Me.chkBlockCast.Checked
    End Sub

    Private Sub cmbZoomResolution_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbZoomResolution.SelectedIndexChanged
        ' The zoom resolution is kept as a list position, independent of the Zoom flag set by
        ' chkZoom.
        GUIWindow(EditorIndex).zoomResolution = Me.cmbZoomResolution.SelectedIndex
    End Sub
End Class
