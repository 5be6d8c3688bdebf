' Draws a pet sprite next to the local player. The position is shifted by the player's direction:
' 0 adds 70 to y, 1 leaves it, and 2 and 3 add 36 to y and move x 32 right or left. The frame
' column follows the player's movement steps, 32 pixels each.
Option Explicit On
Option Strict On

Imports ORPGCore

Public Class Pet

    Sub Draw(ByVal petId As UShort, ByVal petPosition As Vector2)
        With Player(MyIndex)
            Select Case .GetDir
                Case 0
                    petPosition.y += 70
                Case 1
                Case 2
                    petPosition.y += 36
                    petPosition.x += 32
                Case 3
                    petPosition.y += 36
                    petPosition.x -= 32
            End Select

            RenderTexture(Tex_Pet(petId), petPosition.x, petPosition.y, .movement.Steps * 32, 0, 32, 32, 32, 32, dfColor, GameWindow)
        End With
    End Sub

End Class
