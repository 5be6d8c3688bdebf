''' <summary>
''' Holds the shared instances of the client's UI panel classes and a helper that draws a scroll bar
''' thumb.
''' </summary>
Module modUI
    Public UI_Currency As New clsUI_Currency
    Public UI_PlayerStore As New clsUI_PlayerStore
    Public UI_QuestBook As New QuestBookUI
    Public UI_Help As New HelpUI
    Public UI_Buddies As New BuddiesUI
    Public UI_Chat As New ChatUI
    Public UI_Pins As New PinsUI

    Public Sub DrawScrollBar(barPos As Vector2, barColor As SFML.Graphics.Color, barValue As Short, barMax As Short, barSize As Integer)
        Try
            If barMax > 0 Then
                barSize -= 13
                ' Offset equals barValue * track / barMax, where track is barSize minus the
                ' 13-pixel thumb height: value 5, max 10, size 113 gives 50.
                Dim side As Integer = CInt(barValue / barSize / (barMax / barSize) * barSize)

                ' draw filling
                RenderTexture(Tex_White, barPos.x, barPos.y + side, 0, 0, 19, 13, 19, 13, barColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
