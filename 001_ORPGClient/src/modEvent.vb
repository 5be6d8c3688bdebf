''' <summary>
''' Draws a translucent side panel with event or ranking information for the player's current map,
''' and keeps the event counter shown there. drawEventQuestUI ignores the Y it is given and places
''' the panel under the quest log: its height follows the number of quest entries and whether the
''' log is minimized, and the panel moves 133 pixels up when the minimap is hidden. The panel is
''' drawn on maps 38 and 56, and on any other map whose Moral entry has a positive Int(1). Map 38
''' lists the top four PvP players, map 56 shows inEvent.Count, and other maps list the top four of
''' a per-map ranking plus the player's own score.
''' </summary>
Module modEvent
#Region "Structure"
    Structure inEventRec
        Dim Count As Integer
    End Structure
    Public inEvent As inEventRec
#End Region

    Public Sub drawEventQuestUI(X As Integer, Y As Integer)
        ' Off maps 38 and 56, a zero Int(1) means there is nothing to draw, and inEvent.Count is
        ' reset so a stale count does not carry over.
        If Player(MyIndex).GetMap <> 38 AndAlso Player(MyIndex).GetMap <> 56 Then
            If Moral(Map.Moral).Int(1) = 0 Then
                inEvent.Count = 0
                Exit Sub
            End If
        End If

        ' A quest log that is Nothing and an empty quest log both count as having no quests.
        Dim haveQuest As Boolean = If((IsNothing(QuestLog)), False, If((QuestLog.Count > 0), True, False))
        If Not haveQuest Then
            Y = 168
        ElseIf haveQuest = True Then

            If MinimizeQuestLog Then
                Y = 190
            Else
                ' Each quest entry adds 31 pixels, so three entries in an expanded log give Y =
                ' 195 + 93 = 288.
                Y = 195 + (QuestLog.Count * 31)
            End If
        End If
        ' Continuing that example, with the minimap hidden Y becomes 288 - 133 = 155.
        Y -= IIf(CanShowMinimap(), 0, 133)
        RenderTexture(Tex_UI(140).graphic.texture, X, Y, 0, 0, Tex_UI(140).graphic.texture.Size.X, Tex_UI(140).graphic.texture.Size.Y, Tex_UI(140).graphic.texture.Size.X, Tex_UI(140).graphic.texture.Size.Y, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)

        Dim gif As Integer
        Select Case Player(MyIndex).GetMap
#Region "Soccer"
            Case 38
                DrawFonte("Ranking", dfColor, X + 10, Y + 6, 0, GameWindow, False, 2, 0, 0, 1)

                For i = 1 To 4
                    With PlayerRank.ByPVP.Players(i)
                        gif = .Classes + 2
                        RenderTexture(Tex_Misc(gif), X + 2, Y + 4 + (i * 32), 0, 0, 30, 30, 15, 15, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        DrawFonte(.Name, dfColor, X + 39, Y + (i * 33) + 1, 0, GameWindow, False, 1, 0, 0, 1)
                        DrawFonte("Kills: " & .Kills.ToString, dfColor, X + 39, Y + 14 + (i * 33), 0, GameWindow, False, 1, 0, 0, 1)
                    End With
                Next

#End Region
#Region "Red o Bano"
            Case 56
                DrawFonte(GetText(70, Nothing), dfColor, X + 10, Y + 6, 0, GameWindow, False, 2, 0, 0, 1)
                RenderTexture(Tex_Npc(152), X + 20, Y + 18, 0, 0, 128, 128, 128 \ 2, 128 \ 2, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

                Dim text As String
                text = $"{inEvent.Count} Krombie"
                DrawFonte(text, dfColor, AlignCenter(text, X + 80, 1), Y + 135, 0, GameWindow, False, 2, 0, 0, 1)
#End Region
            Case Else
                If Moral(Map.Moral).Int(1) > 0 Then
                    ' Int(1) is one-based, so a value of 1 selects MapRank(0).
                    Dim RendIndex As Byte = Moral(Map.Moral).Int(1) - 1
                    DrawFonte("Ranking", dfColor, X + 10, Y + 6, 0, GameWindow, False, 2, 0, 0, 1)
                    DrawFonte(formatMinutes(MapRankTimer), dfColor, rightAlign(formatMinutes(MapRankTimer), X + 160, 1), Y + 7, 0, GameWindow, False, 1, 0, 0, 1)

                    For i = 1 To 4
                        ' Sizing Players to index 4 before each access keeps Players(i) in range
                        ' for i up to 4, whatever length the ranking arrived with.
                        ReDim Preserve PlayerRank.MapRank(RendIndex).Players(4)
                        With PlayerRank.MapRank(RendIndex).Players(i)
                            ' Empty ranking slots are skipped, leaving gaps instead of blank rows.
                            If Not String.IsNullOrEmpty(.Name) Then
                                gif = .Classes + 2
                                RenderTexture(Tex_Misc(gif), X + 2, Y + 4 + (i * 32), 0, 0, 30, 30, 15, 15, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                DrawFonte(.Name, dfColor, X + 39, Y + (i * 33) + 1, 0, GameWindow, False, 1, 0, 0, 1)
                                DrawFonte("Score: " & .Score, dfColor, X + 39, Y + 14 + (i * 33), 0, GameWindow, False, 1, 0, 0, 1)
                            End If
                        End With
                    Next

                    ' A second, shorter strip of the same panel texture is drawn under the ranking
                    ' to hold the player's own score line.
                    RenderTexture(Tex_UI(140).graphic.texture, X, Y + 164, 0, 0, Tex_UI(140).graphic.texture.Size.X, Tex_UI(140).graphic.texture.Size.Y - 133, Tex_UI(140).graphic.texture.Size.X, Tex_UI(140).graphic.texture.Size.Y - 133, ColorRGBA(255, 255, 255, 190), GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte($"{IIf(GetClientLanguage() = MyLanguage.ES, "Puntaje", "Score")}: {MySoccerScore}", dfColor, X + 8, Y + 170, 0, GameWindow, False, 2, 0, 0, 1)
                End If
        End Select
    End Sub
End Module
