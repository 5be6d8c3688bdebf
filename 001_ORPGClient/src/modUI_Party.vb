' Draws and handles the party panel and the compact party list on the game view, all driven by the
' shared modTypes.Party record with member slots 1 to 4. Both drawing routines read each slot
' whose index is above 0 and use that index to look up live vitals and the map in the Player
' array. Input_Party turns panel clicks into leave, invite and kick actions. LeaveParty and
' ClearParty decide whether the server is notified or local state is wiped. getClassHabUI picks
' the class skill window whose height positions the party list.
Imports SFML.Graphics

Module modUI_Party

    ''' <summary>
    ''' Draws in three layers: member portraits first, then the panel image over them, then names,
    ''' leader icons and vital bars on top. X and Y are the panel's top-left corner and Size is its
    ''' width and height.
    ''' </summary>
    Public Sub DrawUI_Party(X As Integer, Y As Integer, Size As Vector2)
        Dim X1 As Integer, Y1 As Integer, name As Color, PartyIndex As Long, barHeight As Integer
        Dim sText As String

        X1 = X - 31
        Y1 = Y - 52

        RenderTexture(Tex_UI(77).graphic.texture, X1 + 40, Y1 + 76, 0, 0, 51, 173, 51, 173, dfColor, ORPGClient.modGlobals.GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

        If ORPGClient.modTypes.Party.MemberCount > 0 Then
            ' Slots run from 4 down to 1, and each slot sits 40 pixels below the previous one.
            ' Slot 1 is therefore drawn last and overlaps the slot beneath it.
            For i = 4 To 1 Step -1
                If ORPGClient.modTypes.Party.Member(i).index > 0 Then
                    PartyIndex = CInt(ORPGClient.modTypes.Party.Member(i).index)
                    Dim Pos As New Vector2(X1, Y1 - 40 + i * 40)

                    Dim HairTint As Color = ConvStringToRGBA(ORPGClient.modTypes.Party.Member(i).HairTint)
                    Dim Helmet As Integer = ORPGClient.modTypes.Party.Member(i).Helmet
                    Dim Mask As Integer = ORPGClient.modTypes.Party.Member(i).Mask
                    Dim surTint As Color

                    ' Members of class 1 or 3 keep an untinted body; every other class has its
                    ' body tinted with the hair color.
                    If Not (ORPGClient.modTypes.Party.Member(i).Classes = 1) And Not (ORPGClient.modTypes.Party.Member(i).Classes = 3) Then
                        surTint = New Color(HairTint)
                    Else
                        surTint = New Color(modColor.dfColor)
                    End If

                    ' A flat 38-pixel colored square sits behind the sprite, and the member's
                    ' level is drawn inside it further down.
                    Call RenderTexture(Tex_White, Pos.x + 44, Pos.y + 90, 0, 0, 38, 38, 38, 38, ColorRGBA(193, 113, 85, 255), GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

                    Call RenderTexture(Tex_Player(ORPGClient.modTypes.Party.Member(i).Sprite).body, Pos.x, Pos.y, 0, -30, 128, 128, 64, 64, surTint, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    Call RenderTexture(Tex_Player(ORPGClient.modTypes.Party.Member(i).Sprite).head, Pos.x, Pos.y, 0, -30, 128, 128, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

                    ' Hair is skipped when the helmet item's isHair flag is nonzero. With no
                    ' helmet, Item(0) is the entry consulted.
                    If ORPGClient.modTypes.Party.Member(i).Hair > 0 And ORPGClient.modTypes.Item(Helmet).isHair = 0 Then
                        Call RenderTexture(Tex_Hair(ORPGClient.modTypes.Party.Member(i).Hair), Pos.x, Pos.y + 60, 0, 64, 128, 128, 64, 64, HairTint, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    End If
                    If Helmet > 0 Then
                        Call RenderTexture(PaperDollGFX(ORPGClient.modTypes.Item(Helmet).Paperdoll.sprite), Pos.x + 6, Pos.y, 6, 38, 128, 128, 58, 60, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    End If
                    If Mask > 0 Then
                        Call RenderTexture(PaperDollGFX(ORPGClient.modTypes.Item(Mask).Paperdoll.sprite), Pos.x, Pos.y, 0, 38, 128, 128, 64, 60, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    End If

                    DrawFonte(ORPGClient.modTypes.Party.Member(i).Level.ToString(), dfColor, Pos.x + 48, Pos.y + 114, 0, ORPGClient.modGlobals.GameWindow, False, 1, 0, 0, 1.0F)
                End If
            Next
        End If
        RenderTexture(Tex_UI(GUIWindow(modEnumerations.UIEnum.PARTY).pic).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, ORPGClient.modGlobals.GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
        DrawUITitle(modEnumerations.UIEnum.PARTY, New Vector2(X, Y), modLanguage.Lang.Custom, Nothing, 4)

        If ORPGClient.modTypes.Party.MemberCount > 0 Then

            'Name & gaugebars
            For i = 1 To 4
                If ORPGClient.modTypes.Party.Member(i).index > 0 Then
                    PartyIndex = CInt(ORPGClient.modTypes.Party.Member(i).index)
                    sText = ORPGClient.modTypes.Party.Member(i).Name
                    name = dfColor
                    ' Rows are 40 pixels apart starting at Y + 12, and all names and bars share
                    ' the column at X + 97.
                    Y1 = (Y + 12) + ((i - 1) * 40)
                    X1 = (X + 7) + 90

                    DrawFonte(sText, name, (X1 - 13) + AlignCenter(sText, 32, 1), (Y1 + 25), 0, ORPGClient.modGlobals.GameWindow, False, 1, 0, 0, 1.0F)
                    ' The leader's row gets the icon cut from Tex_Misc(19) at source x 68.
                    If ORPGClient.modTypes.Party.Leader = ORPGClient.modTypes.Party.Member(i).index Then
                        RenderTexture(Tex_Misc(19), X1 - 45, Y1 + 25, 68, 0, 17, 17, 17, 17, dfColor, ORPGClient.modGlobals.GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                    End If

                    ' Bars are drawn only for members on the local player's map; members elsewhere
                    ' show a name and nothing more.
                    If ORPGClient.modTypes.Player(PartyIndex).map = ORPGClient.modTypes.Player(ORPGClient.modGlobals.MyIndex).GetMap() Then

                        ' Vital 1 gets an 11-pixel bar and vital 2 gets a 6-pixel one, 12 pixels
                        ' apart, using bar textures 17 and 18.
                        For ii = 1 To 2 'all vitals
                            Size.X = 0
                            If GetPlayerVital(PartyIndex, ii) > 0 Then
                                If ORPGClient.modTypes.Player(PartyIndex).MaxVital(ii) > 0 Then
                                    ' Size.X is reused here as the bar width, scaled to 124
                                    ' pixels. For example, 50 of 200 gives 31. When the vital or
                                    ' its maximum is zero, the width stays 0, and any width
                                    ' is capped at 124.
                                    Size.X = CInt(ORPGClient.modTypes.Player(PartyIndex).vital(ii) / 124 / (ORPGClient.modTypes.Player(PartyIndex).MaxVital(ii) / 124) * 124)
                                End If
                            End If
                            If Size.X > 124 Then Size.X = 124

                            If ii > 1 Then
                                barHeight = 6
                            Else
                                barHeight = 11
                            End If

                            RenderTexture(Tex_Bars(16 + ii), X1 - 43, Y1 + 30 + (ii * 12), 0, 0, Size.X, barHeight, Size.X, barHeight, dfColor, ORPGClient.modGlobals.GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
                        Next

                    End If
                End If
            Next

        End If

        ' The label from text 414 is always drawn; the 16-pixel mark beside it appears only while
        ' item sharing is on.
        DrawFonte(GetText(414, Nothing), ColorRGBA(90, 20, 77, 255), X + 38, Y + 200, 0, ORPGClient.modGlobals.GameWindow, False, 3, 0, 0, 1.0F)
        If ORPGClient.modTypes.Party.shareItems = True Then
            RenderTexture(Tex_UI(12).graphic.texture, X + 16, Y + 200, 0, 0, 16, 16, 16, 16, dfColor, ORPGClient.modGlobals.GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)
        End If
    End Sub

    ''' <summary>
    ''' Maps a class to its skill window: 1 to KNIGHT, 2 to STALKER, 3 to MAGE and 4 to HUNTER. An
    ''' argument of 0 or above Max_Classes falls back to the local player's class. Any other class
    ''' returns Nothing, which for an enum is the value 0.
    ''' </summary>
    Public Function getClassHabUI(Optional cClass As Integer = 0) As modEnumerations.UIEnum

        If cClass = 0 Or cClass > Max_Classes Then cClass = ORPGClient.modTypes.Player(modGlobals.MyIndex).GetClass()

        Select Case cClass
            Case Is = 1
                Return modEnumerations.UIEnum.KNIGHT
            Case Is = 3
                Return modEnumerations.UIEnum.MAGE
            Case Is = 4
                Return modEnumerations.UIEnum.HUNTER
            Case Is = 2
                Return modEnumerations.UIEnum.STALKER
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the bonus label for the party's type and size. Type 0 gives 15%, 25% or 30% for 2, 3
    ''' or 4 members, and type 1 gives 30% or 40% for 3 or 4. Types 2 and 3 give 50% at any size.
    ''' Every unlisted combination, such as type 1 with 2 members, falls through to "100%".
    ''' </summary>
    Public Function GetPartyBonus(Optional ByRef bonusChance As String = Nothing) As String
        Select Case ORPGClient.modTypes.Party.Type
            Case Is = 0 'Exp
                If ORPGClient.modTypes.Party.MemberCount = 2 Then Return ("15%")
                If ORPGClient.modTypes.Party.MemberCount = 3 Then Return ("25%")
                If ORPGClient.modTypes.Party.MemberCount = 4 Then Return ("30%")
            Case Is = 1 'Crit & Graduales
                If ORPGClient.modTypes.Party.MemberCount = 3 Then Return ("30%")
                If ORPGClient.modTypes.Party.MemberCount = 4 Then Return ("40%")
            Case Is = 2 'DOUBLE
                Return ("50%")
            Case Is = 3 'ROB, DEXTERITY PARTY TYPE
                Return ("50%")
        End Select
        Return ("100%")
    End Function

    ''' <summary>
    ''' Draws one row per occupied slot: a class icon, the level and name, and an HP bar.
    ''' SetGameView(True) runs only after the empty-party check, so an empty party leaves the view
    ''' untouched. Otherwise the view is switched back after the Try, even when drawing throws.
    ''' </summary>
    Public Sub DrawPartyFaces()
        Try

            Dim y2 As Integer
            Dim xpoint As Integer = 197
            Dim barWidthMax As Integer = 239
            Dim it As String
            Dim MinVital As Integer
            Dim v As Long
            Dim l As Integer
            If Party.MemberCount = 0 Then Exit Sub
            SetGameView(True, ScreenZoom)
            v = 74

            For index = 1 To 4

                If Party.Member(index).index > 0 Then
                    Dim PartyIndex = CInt(Party.Member(index).index)
                    Dim PartySprite = Party.Member(index).Sprite
                    Dim PartyHair = Party.Member(index).Hair
                    Dim PartyHairTint As Color = ConvStringToRGBA(Party.Member(index).HairTint)

                    If Not (Player(PartyIndex).IsAlive()) Then PartySprite = 7

                    MinVital = 4
                    ' The list starts below the class skill window's height plus 60 pixels, with
                    ' 60 more while WorldBless is active. Each slot then adds 28 pixels.
                    y2 = GUIWindow(getClassHabUI()).Height + 60 + IIf(WorldBless.active, 60, 0)

                    ' In demo mode the class name replaces the member's name. IIf evaluates both
                    ' branches, so GetClassName runs either way.
                    it = IIf(ServerOption.Demo, GetClassName(Party.Member(index).Classes), Party.Member(index).Name) 'Name
                    l = Party.Member(index).Level

                    ' The name is yellow for the leader and the default color otherwise. A dead
                    ' member on the same map is shown in gray, and a member on another map in
                    ' white at alpha 80. The class icon reuses the name color's alpha.
                    Dim nameColor As Color = IIf(Party.Leader = Party.Member(index).index, getColor.Yellow, dfColor)

                    ' On the same map, a black backing at alpha 175 is drawn at full width with
                    ' the HP fill over it. On another map only a full 74-pixel bar faded to alpha
                    ' 80 is drawn, showing no HP value.
                    If Player(PartyIndex).map = Player(MyIndex).GetMap() Then
                        If Not (Player(PartyIndex).IsAlive()) Then nameColor = getColor.Gray

                        xpoint = 0
                        If GetPlayerVital(PartyIndex, modEnumerations.Vitals.HP) > 0 Then
                            If Player(PartyIndex).MaxVital(1) > 0 Then
                                ' The HP width is scaled to the 74-pixel bar. For example, 300 of
                                ' 400 gives 56. When HP or max HP is zero, xpoint stays 0,
                                ' and any width is capped at 74.
                                xpoint = CInt(Player(PartyIndex).vital(1) / v / (Player(PartyIndex).MaxVital(1) / v) * v)
                            End If
                        End If
                        If xpoint > v Then xpoint = v

                        'Draw Hp en black
                        RenderTexture(Tex_Bars(13), MinVital, y2 + (index * 28) + 12 - 50, 0, 0, v, 11, v, 11, ColorRGBA(0, 0, 0, 175), GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

                        'Draw Hp en green
                        RenderTexture(Tex_Bars(13), MinVital, y2 + (index * 28) + 12 - 50, 0, 0, xpoint, 11, xpoint, 11, dfColor, GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

                    Else
                        'Change Alpha
                        nameColor = ColorRGBA(255, 255, 255, 80)

                        'Draw Hp en black
                        RenderTexture(Tex_Bars(13), MinVital, y2 + (index * 28) + 12 - 50, 0, 0, 74, 11, 74, 11, ColorRGBA(255, 255, 255, nameColor.A), GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

                    End If

                    'Draw Class
                    RenderTexture(Tex_Misc(2 + Party.Member(index).Classes), MinVital, ((y2 + (index * 28) - 54)), 0, 0, 15, 15, 15, 15, ColorRGBA(255, 255, 255, nameColor.A), GameWindow, 0, False, False, 0, False, modEnumerations.Flip.Normal)

                    ' The row text is "Lv.", the level and then the name, placed 17 pixels right
                    ' of the class icon.
                    DrawText(1, String.Format("Lv.{0} {1}", l, it), New Vector2(MinVital + 17, ((y2 + (index * 28)) - 55)), nameColor, GameWindow, 3L, 0, 13)

                End If

            Next

        Catch ex As Exception
            ' Drawing errors go to GetExceptionInfo instead of propagating, so the rest of the
            ' frame still runs.
            GetExceptionInfo(ex, "", False)
        End Try
        SetGameView(False, ScreenZoom)
    End Sub

    ''' <summary>
    ''' Clears the party record and gives it a fresh member array with indices 0 to 4, because the
    ''' drawing and input code index slots 1 to 4 directly. The chat offset MoveChat is reset as
    ''' well.
    ''' </summary>
    Public Sub ClearParty()
        ORPGClient.modTypes.Party = Nothing
        ORPGClient.modTypes.Party.Member = New modTypes.MemberPartyRec(4) {}
        ORPGClient.modUI_Chat.MoveChat = 0
    End Sub

    ''' <summary>
    ''' When the party has a leader, the server is notified through the panel's button message and
    ''' local state is left as it is. With no leader, the party is cleared locally and message 65 is
    ''' logged.
    ''' </summary>
    Public Sub LeaveParty()
        If ORPGClient.modTypes.Party.Leader > 0 Then
            Call Send_Button(modEnumerations.UIEnum.PARTY, 0, 0, Nothing, 0)
            Exit Sub
        Else
            Call ClearParty()
            ORPGClient.modGeneral.CheckLogMsg(GetText(65, Nothing), ORPGClient.modTypes.getColor.Red)
        End If
    End Sub

    ''' <summary>
    ''' Handle 1 is mouse down and Handle 2 is mouse up; only a mouse up with button 1 triggers
    ''' actions. The close button is checked first and ends handling when hit.
    ''' </summary>
    Public Sub Input_Party(myButton As Byte, Handle As Byte)
        Dim CloseWindow As Boolean = False
        Dim windowID As Integer = modEnumerations.UIEnum.PARTY
        Select Case Handle
            Case 1
                HandleMouseDownByWindow(windowID, 50)
            Case 2
                If myButton = 1 Then
                    If Input_CloseButton(modEnumerations.UIEnum.PARTY, True) Then Exit Sub
                    ' Each of the 50 button slots is tested in turn. The returned click is
                    ' compared against the window's buttons 1 to 3, which mean leave, invite and
                    ' kick.
                    For i = 1 To 50
                        Dim Click As UInt16
                        Click = HandleMouseUpByWindow(windowID, i, CloseWindow)

                        Select Case Click
                            Case modTypes.GUIWindow(windowID).button(1)
                                LeaveParty()

                            Case modTypes.GUIWindow(windowID).button(2)
                                ' An invite needs a target of type 1 that is not the local player;
                                ' otherwise message 128 is logged.
                                If ORPGClient.modGlobals.MyTargetType = 1 And Not (ORPGClient.modGlobals.MyTarget = ORPGClient.modGlobals.MyIndex) Then
                                    Call SendPartyRequest(ORPGClient.modGlobals.MyTarget)
                                Else
                                    CheckLogMsg(GetText(128, Nothing), modTypes.getColor.Red)
                                End If

                            Case modTypes.GUIWindow(windowID).button(3)
                                'Kick button
                                If Party.Leader = 0 Then Exit Sub
                                If Not Party.Leader = ORPGClient.modGlobals.MyIndex Then
                                    CreateLogMsg((GetText(115, Nothing)), modTypes.getColor.Red)
                                    Exit Sub
                                End If
                                Send_Button(modEnumerations.UIEnum.PARTY, i, 0, Nothing, 0)
                        End Select

                        ' The mouse-up handler can flag the window as closed, which stops testing
                        ' of the remaining slots.
                        If CloseWindow Then
                            Exit Sub
                        End If
                    Next
                End If

        End Select
    End Sub

End Module
