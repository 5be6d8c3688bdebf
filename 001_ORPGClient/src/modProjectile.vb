''' <summary>
''' Returns a projectile's frame count. When the picture index is valid and above 0, and its loaded
''' texture is exactly 32 pixels tall, the width is divided by 32, so 96 pixels gives 3. Every other
''' case gives 1.
''' </summary>
Module modProjectile

#Region "Projectile Animations."

    Public Function GetProjectileMaxFrame(ByVal prjNum As UShort) As UShort
        GetProjectileMaxFrame = 1

        If NotValid(Projectil(prjNum).Pic, GraphicFiles(21).Max) Then
            Exit Function
        End If

        If Projectil(prjNum).Pic > 0 Then
            If IsNothing(Tex_Projectil(Projectil(prjNum).Pic)) Then Exit Function

            If Tex_Projectil(Projectil(prjNum).Pic).Size.Y = 32 Then
                GetProjectileMaxFrame = (Tex_Projectil(Projectil(prjNum).Pic).Size.X / 32)
            End If

            Exit Function
        End If
    End Function

#End Region

End Module
