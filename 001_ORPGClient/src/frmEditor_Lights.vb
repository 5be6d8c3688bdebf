''' <summary>
''' Edits the Light array in place: the scroll bar picks an index, its handler copies that entry's
''' fields into the controls, and each control's change handler writes its value straight back into
''' the same entry. Ratio, color and blink changes redraw a preview in EditorLight_Box through
''' DrawEditor_LightBox. LightIndex is the shared state every handler uses, so it must be set before
''' any control is filled. Save calls SaveLight, while Cancel calls LoadLight and then closes the
''' form.
''' </summary>
Public Class frmEditor_Lights

    Dim LightIndex As Integer

    Private Sub scrlLightIndex_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrlLightIndex.ValueChanged
        ' LightIndex is set first because filling the controls below fires their change handlers,
        ' which write into Light(LightIndex); a stale index would copy these values into the
        ' previously selected light.
        LightIndex = scrlLightIndex.Value
        lblName.Text = "#" & LightIndex & " " & Light(LightIndex).Name
        txtName.Text = Light(LightIndex).Name
        numRatio.Value = Light(LightIndex).Ratio
        txtBlinkRatio.Text = Light(LightIndex).BlinkRatio
        If IsNothing(Light(LightIndex).OffSet) Then
            Light(LightIndex).OffSet = New Vector2(0, 0)
        End If
        numOffsetX.Value = Light(LightIndex).OffSet.x
        numOffsetY.Value = Light(LightIndex).OffSet.y
        txtRGBA.Text = ConvRGBAToString(Light(LightIndex).Color)

    End Sub

    Private Sub numRatio_ValueChanged(sender As Object, e As EventArgs) Handles numRatio.ValueChanged
        Light(LightIndex).Ratio = numRatio.Value
        Call DrawEditor_LightBox()
    End Sub

    Private Sub txtRGBA_TextChanged(sender As Object, e As EventArgs) Handles txtRGBA.TextChanged
        Light(LightIndex).Color = ConvStringToRGBA(txtRGBA.Text)
        Call DrawEditor_LightBox()
    End Sub

    Public Sub DrawEditor_LightBox()
        Dim color As SFML.Graphics.Color
        color = Light(LightIndex).Color
        Dim tex As Integer = 156
        Dim Blink As Double = Nothing
        If LightRadiant Then Blink += Light(LightIndex).BlinkRatio
        ' With Ratio 100 and no blink, the scale is 100 / 100 * 1.45 = 1.45, so the texture draws
        ' at 220 * 1.45 = 319 pixels square; the blink ratio is added only when LightRadiant is
        ' set.
        Dim Ratio = Light(LightIndex).Ratio / 100 * 1.45 + Blink
        EditorLight_Box.Clear(getColor.Black)

        RenderTexture(Tex_UI(tex).graphic.texture, Nothing, Nothing, Nothing, Nothing, 220 * Ratio, 220 * Ratio, Tex_UI(tex).graphic.texture.Size.X,
               Tex_UI(tex).graphic.texture.Size.Y, color, EditorLight_Box)

        EditorLight_Box.Display()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Call SaveLight()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Call LoadLight()
        Me.Close()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Light(LightIndex).Name = txtName.Text
    End Sub

    Private Sub frmEditor_Lights_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        scrlLightIndex.Value = 1
        ' The bar already stands at 1, so ValueChanged does not fire; light 1 is loaded here,
        ' otherwise edits would go to light 0, which is never saved.
        scrlLightIndex_Scroll(scrlLightIndex, EventArgs.Empty)
    End Sub

    Private Sub txtBlinkRatio_TextChanged(sender As Object, e As EventArgs) Handles txtBlinkRatio.TextChanged
        ' Text that is not numeric is ignored, so the stored blink ratio keeps its last numeric
        ' value.
        If IsNumeric(txtBlinkRatio.Text) Then
            Light(LightIndex).BlinkRatio = txtBlinkRatio.Text
            Call DrawEditor_LightBox()
        End If

    End Sub

    ''' <summary>
    ''' Offset changes update the light but do not redraw the preview.
    ''' </summary>
    Private Sub numOffsetX_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetX.ValueChanged
        Light(LightIndex).OffSet.x = numOffsetX.Value

    End Sub

    Private Sub numOffsetY_ValueChanged(sender As Object, e As EventArgs) Handles numOffsetY.ValueChanged
        Light(LightIndex).OffSet.y = numOffsetY.Value

    End Sub

End Class
