''' <summary>
''' Draws the friends window and turns the user's current pick into friend-list requests sent with
''' SendUIBuddies. Every routine rebuilds the same ordering from CPlayer.friends.allFriends:
''' occupied slots (class above zero) whose status is set come first, then the other occupied slots,
''' each group in slot order. BuddiesSelected is a 1-based position in that combined ordering, not a
''' slot number. DrawUI_Buddies highlights that position and shows details of the slot behind it.
''' DelPlayerBuddies, FindPlayerBuddies and PartyPlayerBuddies (through IsBuddieOnline) map the
''' position back to a slot on each call, so the same position can point to another friend after a
''' status change.
''' </summary>
Module modUI_Buddies

    ''' <summary>
    ''' 1-based position in the online-then-offline ordering; values of 0 or above MAX_FRIENDS make
    ''' the delete, find and online checks log text 128 and stop.
    ''' </summary>
    Public BuddiesSelected As Integer

#Region "Functions"
    Sub DrawUI_Buddies(X As Integer, Y As Integer, Size As Vector2)
        ' 1-based lists of slot numbers; index 0 is never written, so 51 entries hold up to 50
        ' slots per group.
        Dim buddiesOn(50) As Integer
        Dim buddiesOff(50) As Integer
        Dim buddieIndex As Byte
        Dim online As Integer
        Dim offline As Integer
        Dim labelColor As SFML.Graphics.Color
        Dim i As Integer
        Dim width As Integer
        Dim height As Integer
        ' Stays 0 unless the selected position is one of the rows drawn this frame, so the details
        ' panel disappears when the selection is scrolled out of view.
        Dim iBuddiesSelected As Byte
        width = Size.x
        height = Size.y

        RenderTexture(Tex_UI(GUIWindow(UIEnum.BUDDIES).pic).graphic.texture, X, Y, 0, 0, width, height, width, height, dfColor)
        online = 0
        offline = 0

        ' Example: slot 3 online, slot 5 offline, slot 7 online gives buddiesOn = {3, 7} and
        ' buddiesOff = {5}, so positions 1, 2, 3 map to slots 3, 7, 5.
        For i = 1 To 50
            If CPlayer.friends.allFriends(i).class > 0 Then
                If CPlayer.friends.allFriends(i).status Then
                    online = online + 1
                    buddiesOn(online) = i
                Else
                    offline = offline + 1
                    buddiesOff(offline) = i
                End If
            End If
        Next

        DrawUITitle(UIEnum.BUDDIES, New Vector2(X, Y), Lang.titleBuddies, String.Format("{0}/{1}", (online + offline).ToString(), MAX_FRIENDS))
        ' The scroll range is the total minus 14 because 14 rows fit in the list.
        DrawScrollBar(New Vector2(X + 151, Y + 57), ColorRGBA(90, 20, 77), UI_Buddies.Scroll, CShort(online + offline - 14), 225)
        For i = 1 To online + offline
            ' Shows positions Scroll+1 through Scroll+14; with Scroll 2, position 3 is drawn 18 px
            ' below the base row offset and position 16 is hidden.
            If (i > UI_Buddies.Scroll) AndAlso (i < UI_Buddies.Scroll + 15) Then
                ' Positions past the online count index the offline list, so position online+1 is
                ' buddiesOff(1).
                If i > online Then
                    buddieIndex = buddiesOff(i - online)
                Else
                    buddieIndex = buddiesOn(i)
                End If
                With CPlayer.friends.allFriends(buddieIndex)
                    DrawClassIcon(.class, New Vector2(X + 22, Y + 27 + (i - UI_Buddies.Scroll) * 18))
                    ' Online names use the default color and offline names gray; the selected row
                    ' overrides both with yellow.
                    labelColor = CType(IIf(.status, dfColor, getColor.Gray), SFML.Graphics.Color)
                    If BuddiesSelected = i Then labelColor = getColor.Yellow
                    DrawFonte(.name, labelColor, X + 42, Y + 26 + (i - UI_Buddies.Scroll) * 18)
                    If BuddiesSelected = i Then iBuddiesSelected = buddieIndex
                End With
            End If
        Next
        'Informacion buddie's
        X = X + 200
        Y = Y + 33
        ' The panel is drawn to the right of the list at the shifted X/Y, and only for an in-range
        ' slot that is still occupied.
        If iBuddiesSelected > 0 AndAlso iBuddiesSelected <= MAX_FRIENDS Then
            With CPlayer.friends.allFriends(iBuddiesSelected)
                If .class > 0 Then
                    DrawCharacterPaperdoll(.sprite, .hair, .hairColor, .paperdoll, New Vector2(X - 25, Y + 30))
                    DrawFonte($"{.name}", ColorRGBA(90, 20, 77), X - 18, Y + 8, , , 3)

                    RenderTexture(Tex_Misc(.class + 2), X + 44, Y + 31, 0, 0, 15, 15, 15, 15, dfColor)
                    DrawFonte(GetClassName(.class), ColorRGBA(90, 20, 77), X + 63, Y + 30, , , 3)

                    DrawFonte(GetPlayerSexName(.sex), ColorRGBA(90, 20, 77), X + 48, Y + 47, , , 3)

                    DrawFonte(.date, ColorRGBA(90, 20, 77), X + 58, Y + 64, , , 3)

                    ' Status line shows text 253 in green when online and text 254 in red
                    ' otherwise.
                    DrawFonte(CType(IIf(.status, GetText(253), GetText(254)), String), CType(IIf(.status, getColor.Green, getColor.Red), SFML.Graphics.Color), X + 48, Y + 81, , , 3)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Works from a name when one is given and otherwise from a player index, then requests the add
    ''' with code 1.
    ''' </summary>
    Sub AddPlayerBuddies(playerTargetIndex As UShort, Optional playerTargetName As String = vbNullString)
        Dim i As Integer

        Try

            ' Nothing happens while a dialogue is open.
            If dialogueIndex > 0 Then Exit Sub

            If String.IsNullOrEmpty(playerTargetName) Then
                ' Index 0 or the player's own index is rejected with text 128, as is a name equal
                ' to the player's own name.
                If playerTargetIndex = 0 OrElse playerTargetIndex = MyIndex Then
                    CheckLogMsg(GetText(128), getColor.Red)
                    Exit Sub
                End If
                playerTargetName = Player(playerTargetIndex).GetName()
            Else
                If playerTargetName = Player(MyIndex).GetName() Then
                    CheckLogMsg(GetText(128), getColor.Red)
                    Exit Sub
                End If
            End If

            ' Stops at the first free slot (class 0); the list counts as full only when slot
            ' MAX_FRIENDS is taken as well.
            For i = 1 To MAX_FRIENDS
                If CPlayer.friends.allFriends(i).class = 0 Then Exit For
                If i = MAX_FRIENDS Then
                    CheckLogMsg(GetText(152), getColor.Red)
                    Exit Sub
                End If
            Next

            ' If IsPlayerBlocked reports the name, the method returns without sending and without
            ' a message.
            If IsPlayerBlocked(playerTargetName, True) Then Exit Sub

            SendUIBuddies(playerTargetName, 1)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps BuddiesSelected back to a slot with the same online-then-offline ordering as the
    ''' drawing code and sends that slot with code 0.
    ''' </summary>
    Sub DelPlayerBuddies()

        Dim buddiesOn(50) As Integer
        Dim buddiesOff(50) As Integer
        Dim online As Integer
        Dim offline As Integer
        Dim i As Integer
        Dim buddieIndex As Byte

        Try
            If BuddiesSelected <= 0 OrElse BuddiesSelected > MAX_FRIENDS Then
                CheckLogMsg(GetText(128), getColor.Red)
                Exit Sub
            End If

            For i = 1 To 50
                If CPlayer.friends.allFriends(i).class > 0 Then
                    If CPlayer.friends.allFriends(i).status Then
                        online = online + 1
                        buddiesOn(online) = i
                    Else
                        offline = offline + 1
                        buddiesOff(offline) = i
                    End If
                End If
            Next

            ' Positions up to the online count are taken from the online list; later positions are
            ' offset into the offline list.
            If BuddiesSelected <= online Then
                buddieIndex = buddiesOn(BuddiesSelected)
            Else
                buddieIndex = buddiesOff(BuddiesSelected - online)
            End If

            SendUIBuddies(buddieIndex, 0)

        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the slot into BuddiesSel and returns True only when the selected position falls in
    ''' the online group; an offline pick logs text 149, and that case, a bad selection or an
    ''' exception all return the default False.
    ''' </summary>
    Public Function IsBuddieOnline(ByRef BuddiesSel As Byte) As Boolean

        Dim buddiesOn(50) As Integer
        Dim buddiesOff(50) As Integer
        Dim online As Integer
        Dim offline As Integer
        Dim i As Integer

        Try
            If BuddiesSelected <= 0 OrElse BuddiesSelected > MAX_FRIENDS Then
                CheckLogMsg(GetText(128), getColor.Red)
                Exit Function
            End If

            For i = 1 To MAX_FRIENDS
                If CPlayer.friends.allFriends(i).class > 0 Then
                    If CPlayer.friends.allFriends(i).status Then
                        online = online + 1
                        buddiesOn(online) = i
                    Else
                        offline = offline + 1
                        buddiesOff(offline) = i
                    End If
                End If
            Next

            If BuddiesSelected <= online Then
                BuddiesSel = buddiesOn(BuddiesSelected)
                Return True
            Else
                CreateLogMsg(GetText(149), getColor.Red)
            End If


        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try

    End Function

    Sub PartyPlayerBuddies()

        Dim index As Byte

        ' index starts at 0 and is filled through the ByRef argument, so the party request with
        ' code 3 is sent only for an online friend.
        If IsBuddieOnline(index) Then SendUIBuddies(index, 3)

    End Sub

    ''' <summary>
    ''' Same mapping as DelPlayerBuddies, but an offline pick logs text 149 instead of sending; an
    ''' online pick is sent with code 2.
    ''' </summary>
    Sub FindPlayerBuddies()
        Dim buddiesOn(50) As Integer
        Dim buddiesOff(50) As Integer
        Dim online As Integer
        Dim offline As Integer
        Dim i As Integer
        Dim buddieIndex As Byte
        Try
            If BuddiesSelected <= 0 OrElse BuddiesSelected > MAX_FRIENDS Then
                CheckLogMsg(GetText(128), getColor.Red)
                Exit Sub
            End If
            For i = 1 To MAX_FRIENDS
                If CPlayer.friends.allFriends(i).class > 0 Then
                    If CPlayer.friends.allFriends(i).status Then
                        online = online + 1
                        buddiesOn(online) = i
                    Else
                        offline = offline + 1
                        buddiesOff(offline) = i
                    End If
                End If
            Next
            ' Only the online group is accepted, so an offline selection never reaches
            ' SendUIBuddies.
            If BuddiesSelected <= online Then
                buddieIndex = buddiesOn(BuddiesSelected)
            Else
                CreateLogMsg(GetText(149), getColor.Red)
                Exit Sub
            End If
            SendUIBuddies(buddieIndex, 2)
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

#End Region
End Module
