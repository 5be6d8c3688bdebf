''' <summary>
''' Runs the client side of the fishing minigame plus small profession helpers. Each FishingLogic
''' call sweeps FishingPos between 0 and MaxFishingCount. While FishingActive, it counts a miss
''' whenever FishingPos is more than 17 from FishingCount and ends the session once misses reach the
''' rod's fishing HP. DrawFishingBar renders that same state around the player; both use the
''' module-level Fishing fields and exit unless a rod is equipped. GetProfessionByTool maps tools to
''' professions, and ProfessionLog announces experience gains and level changes.
''' </summary>
Module modProfessions

#Region "Fishing"
    ''' <summary>
    ''' Upper bound of the FishingPos sweep; being even, the 2-step movement lands on it exactly.
    ''' </summary>
    Public Const MaxFishingCount As Byte = 160
    Public Structure FishingBubbleRec
        Dim Pos As Vector2
    End Structure
    Public FishingBubble() As FishingBubbleRec
    Public FishingTime As Integer
    Public FishingDiff As Integer
    ''' <summary>
    ''' Position of the target marker drawn by DrawFishingBar, compared against FishingPos to detect
    ''' misses.
    ''' </summary>
    Public FishingCount As Integer
    Public FishingSpeed As Integer
    ''' <summary>
    ''' Position of the moving item icon along the bar, kept within 0 to MaxFishingCount.
    ''' </summary>
    Public FishingPos As Integer
    Public FishingNum As Integer    'Depend Weapon
    Public FishingY As Integer  'Depend Weapon
    ''' <summary>
    ''' 2 decreases FishingPos and 3 increases it; any other value makes FishingLogic pick one with
    ''' rand(2, 3).
    ''' </summary>
    Public FishingDir As Byte
    ''' <summary>
    ''' Misses counted by FishingLogic, shown as "misses/HP" above the bar.
    ''' </summary>
    Public FishingFail As Byte
    Public FishingRod As Boolean
    Public FishingActive As Boolean

    Public Function GetFishingHP(weaponNum As Integer) As Byte
        ' Fishing HP is the rod item's amount plus upgrade 1 of profession 3, and it is the miss
        ' tolerance used by FishingLogic.
        Return Item(weaponNum).amount + PlayerProfession(3).upgrade(1)  'Get Fishing Hook - Money Fish Hook - Easiest
    End Function

    Public Sub FishingLogic()
        Try
            If Not IsPlaying(MyIndex) Then Exit Sub

            Dim i As Integer = Player(MyIndex).GetEquipmentId(Equipment.Weapon)
            If Not Item(i).Tool = Tool.rod Then Exit Sub
            Dim fh As Integer = GetFishingHP(i)

            Select Case FishingDir
                Case 2
                    ' Reaching an end flips direction without moving on that call, so FishingPos
                    ' never leaves 0 to 160.
                    If FishingPos > 0 Then FishingPos -= 2 Else FishingDir = 3
                Case 3
                    If FishingPos < MaxFishingCount Then FishingPos += 2 Else FishingDir = 2
                Case Else
                    FishingDir = rand(2, 3)
            End Select

            If FishingActive Then
                ' Every call spent more than 17 units out of range counts as one miss, not just
                ' each time the range is left.
                If GetNumberDifference(FishingCount, FishingPos) > 17 Then
                    ' With fh = 3, misses raise FishingFail to 2 and the third miss sends
                    ' Send_ProfessionEnd instead; an fh of 0 or 1 ends on the first miss.
                    If FishingFail + 1 < fh Then
                        FishingFail += 1
                    Else
                        Send_ProfessionEnd()
                    End If
                End If
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub DrawFishingBar()
        Dim pos As Vector2 = Player(MyIndex).Pos
        Dim rec As newRECT

        Try
            If FishingActive = False Then Exit Sub

            Dim max As Integer
            Dim x, y As Integer
            Dim height As Integer = 14
            Dim width As Integer = 200

            x = ConvertMapX(GetPlayerX(MyIndex) * PIC_X) + Player(MyIndex).graphics.offset.x - 84
            y = ConvertMapY(GetPlayerY(MyIndex) * PIC_Y) + Player(MyIndex).graphics.offset.y - 96
            ' The panel is anchored to the player's tile in screen space, 84 left of and 96 above
            ' it, plus the player's graphics offset.
            RenderTexture(Tex_UI(99).graphic.texture, x, y, 0, 0, 206, 76, 206, 76, dfColor, GameWindow)

            Dim n As Integer = Player(MyIndex).GetEquipmentId(Equipment.Weapon)
            If Not Item(n).Tool = Tool.rod Then Exit Sub
            Dim fh As Integer = GetFishingHP(n)


            DrawFonte(String.Format("{0}/{1}", FishingFail, fh), dfColor, x + 8, y + 57, 0, GameWindow, False, TextAlignment.TopLeft, 0, 0, 1)

            Dim fishingColor As SFML.Graphics.Color
            Dim barPos As New Vector2(x + 33, y)

            ' Items whose Value9 int is 2 are drawn rotated by -44 or 44 and flipped according to
            ' direction; other items are drawn unrotated at FishingPos.
            If Item(FishingNum).Int(ItemInt.Value9) = 2 Then
                Select Case FishingDir
                    Case 2 'To right
                        DrawItemIcon(FishingNum, New Vector2(barPos.x + (FishingPos) - 26, y + height + 29), dfColor, 0, Nothing, -44, Flip.Normal, True)
                    Case 3 'To left
                        DrawItemIcon(FishingNum, New Vector2(barPos.x + (FishingPos), y + height + 7), dfColor, 0, Nothing, 44, Flip.Horizontal, True)
                End Select
            Else
                DrawItemIcon(FishingNum, New Vector2(barPos.x - 38 + (FishingPos), y + height + 11), dfColor, 0, Nothing, 0, Flip.Normal, False)
            End If

            ' Uses the same more-than-17 test as FishingLogic, so the marker turns red exactly
            ' while misses are being counted.
            If GetNumberDifference(FishingCount, FishingPos) > 17 Then fishingColor = getColor.Red Else fishingColor = dfColor
            RenderTexture(Tex_Target(2), (barPos.x) - 11 + (FishingCount) - 18, y + height + 19, 0, 0, 39, 25, 39, 25, fishingColor, GameWindow)

            max = CInt(FishingTime / width / (FishingDiff / width) * width)

            rec.top = height
            rec.left = EnumTextureX.FishingBar
            rec.right = rec.left + width
            rec.bottom = rec.top + height
            ' A black strip is drawn under the bar, then the fill of FishingTime against
            ' FishingDiff * 1000.
            RenderTexture(Tex_White, x + 3, y + 3, 0, height, rec.right - rec.left, rec.bottom - rec.top, rec.right - rec.left, rec.bottom - rec.top, ColorRGBA(0, 0, 0), GameWindow)
            DrawUI_Bar(EnumBarType.Fishing, FishingTime, FishingDiff * CInt(1000), New Vector2(x + 3, y + 3), dfColor, width)


        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

#End Region

    Public Const MAX_PROFESSION As Byte = 5
    Public Const MAX_PROFESSION_UPGRADE As Byte = 9

    Public Function GetProfessionByTool(ByVal tool As Tool) As enumProfession
        ' Any other Tool value maps to Digging.
        Select Case tool
            Case Tool.pickaxe
                Return enumProfession.Mining
            Case Tool.hatchet
                Return enumProfession.TreeCutting
            Case Tool.net
                Return enumProfession.Exploration
            Case Tool.rod
                Return enumProfession.Fishing
            Case Else
                Return enumProfession.Digging
        End Select
    End Function

    Public Sub ProfessionLog(ByVal professionId As Byte, ByVal level As Byte, ByVal exp As UInt32)
        With PlayerProfession(professionId)
            ' The logged gain is the stored .exp minus the argument: stored 150 and argument 120
            ' log 30, while an equal or lower stored value logs nothing.
            If .exp > exp Then
                Select Case professionId
                    Case 0 To 3
                        CreateLogMsg(GetText(MsgType.MsgEXPProfession, {GetText(MsgType.MsgPProfession + professionId), (PlayerProfession(professionId).exp - exp).ToString}), dfColor)
                    ' Ids 4 and 5 take their label from MsgPRace onward, offset by id - 4.
                    Case 4 To 5
                        CreateLogMsg(GetText(MsgType.MsgEXPProfession, {GetText(MsgType.MsgPRace + (professionId - 4)), (PlayerProfession(professionId).exp - exp).ToString}), dfColor)
                End Select
            End If
            ' A level change is announced with the stored .level, not the argument; a level
            ' argument of 0 never triggers it.
            If level > 0 And Not level = .level Then
                Dim name As String
                Select Case professionId
                    Case 0 To 3
                        name = GetText(MsgType.MsgPProfession + professionId)
                    Case 4
                        name = GetText(MsgType.MsgPRace)
                    Case Else
                        ' Any id other than 0 to 4 uses the MsgPClass label.
                        name = GetText(MsgType.MsgPClass)
                End Select

                CreateRightLog(name, GetText(MsgType.MsgLevelUp, {.level.ToString}), 1, Profession(professionId).Icon)
                ' Sound files are numbered from 1, so id 0 plays profession_1.wav.
                PlaySound(String.Format("profession_{0}.wav", professionId + 1))
            End If
        End With
    End Sub

End Module
