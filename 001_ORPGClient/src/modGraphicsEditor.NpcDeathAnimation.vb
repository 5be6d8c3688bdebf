Partial Module modGraphicsEditor

    ' Frame number and last tick of each layer of the NPC editor's death animation preview.
    Private npcDeathAnimFrame(1) As Integer
    Private npcDeathAnimTimer(1) As Long

    ''' <summary>
    ''' Plays the NPC's death animation (the one chosen in dudDeathAnimation, 0 = none) in the
    ''' 96 x 96 preview: both layers, each advancing one 192 x 192 frame (five per row) every
    ''' layer duration ms and wrapping after its frame count, drawn at half size.
    ''' </summary>
    Public Sub EditorNpc_DrawDeathAnimation()
        If frmNpc.Visible = False OrElse IsNothing(EditorNPC_DeathAnimation) Then Exit Sub
        Try
            Dim anim As Integer = frmNpc.dudDeathAnimation.SelectedIndex
            EditorNPC_DeathAnimation.Clear(ToSFMLColor(frmNpc.picDeathAnimation.BackColor))

            If anim > 0 AndAlso anim <= UBound(Animation) AndAlso Not IsNothing(Animation(anim).layer) Then
                For i As Integer = 0 To Math.Min(1, UBound(Animation(anim).layer))
                    With Animation(anim).layer(i)
                        If .frames = 0 OrElse NotValid(.sprite, GraphicFiles(MyTexture.animation).Max) Then Continue For
                        If npcDeathAnimTimer(i) + .duration <= GetTickCount() Then
                            npcDeathAnimFrame(i) = If(npcDeathAnimFrame(i) >= .frames, 1, npcDeathAnimFrame(i) + 1)
                            npcDeathAnimTimer(i) = GetTickCount()
                        End If
                        Dim frameIndex As Integer = Math.Max(1, Math.Min(npcDeathAnimFrame(i), CInt(.frames))) - 1
                        Dim tint As SFML.Graphics.Color = If(String.IsNullOrEmpty(.color), dfColor, ConvStringToRGBA(.color))
                        RenderTexture(AnimationsGFX(.sprite), 0, 0, 192 * (frameIndex Mod 5), 192 * (frameIndex \ 5), 96, 96, 192, 192, tint, EditorNPC_DeathAnimation)
                    End With
                Next
            End If

            EditorNPC_DeathAnimation.Display()
        Catch ex As Exception
        End Try
    End Sub

End Module
