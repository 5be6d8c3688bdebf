''' <summary>
''' Handles mouse input for the buddies window and keeps its list scroll offset. On mouse down, a
''' click that no window element takes is hit-tested against the friend names, with online friends
''' listed before offline ones, to set the selected entry. On mouse up, the window buttons add,
''' remove, find or party with a buddy or scroll the list, and wheel events scroll too. The hit test
''' reads Scroll through modUI.UI_Buddies, and MouseWheel clamps it against the count of named
''' friends.
''' </summary>
Public Class BuddiesUI
    Public Scroll As Short
    ''' <summary>
    ''' Number of rows from the scroll offset that the hit test accepts; it is also the margin in
    ''' the scroll-down limit.
    ''' </summary>
    Public Const ScrollMax As Byte = 15
    Public Signal As Boolean

    Public Sub MouseInput(ByVal msButton As Byte, ByVal msAction As Byte, Optional ByVal msWheelDown As Boolean = False)
        Dim buttonID As Boolean

        Dim X As Integer
        Dim Y As Integer
        Dim tmpFriend As Byte

        Dim onlineFriend As Integer
        Dim offlineFriend As Integer
        ' Both arrays are filled from index 1 and index 0 stays unused, so each holds up to
        ' MAX_FRIENDS slot ids.
        Dim onlineId(MAX_FRIENDS) As Integer
        Dim offlineId(MAX_FRIENDS) As Integer

        Select Case msAction
            Case modEnumerations.InputTypes.MouseDown
                Dim button As UShort
                ' The press counts as a click on a friend name only when no window element takes
                ' it.
                If HandleMouseDownByWindow(UIEnum.BUDDIES, modTypes.MAX_LIST, button) = False Then
                    If msButton = MOUSE.Left Then
                        ' set new selected friend
                        ' Gather a list of all friends that are online and all friends that are offline
                        For i As Integer = 1 To modPlayer.MAX_FRIENDS
                            ' Slots whose Class is above zero count as friends, and status decides
                            ' which list they join; each list keeps the order of allFriends.
                            If CPlayer.friends.allFriends(i).Class > 0 Then
                                If CPlayer.friends.allFriends(i).status Then
                                    onlineFriend += 1
                                    onlineId(onlineFriend) = i
                                Else
                                    offlineFriend += 1
                                    offlineId(offlineFriend) = i
                                End If
                            End If
                        Next
                        For I As Integer = 1 To onlineFriend + offlineFriend

                            If (I > modUI.UI_Buddies.Scroll - (I - modUI.UI_Buddies.Scroll) - 2) And (I < (modUI.UI_Buddies.Scroll + ScrollMax)) Then

                                X = GetUIPos(UIEnum.BUDDIES).x + (42 * ScreenZoom)
                                Y = GetUIPos(UIEnum.BUDDIES).y + (27 * ScreenZoom) + ((I - modUI.UI_Buddies.Scroll) * (18 * ScreenZoom))

                                If I > onlineFriend Then
                                    tmpFriend = offlineId(I - onlineFriend)
                                Else
                                    tmpFriend = onlineId(I)
                                End If

                                ' The hit box starts at X,Y; its width is the name's font width
                                ' less 10 and its height is 10, both scaled by ScreenZoom.
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(X, Y), New Vector2(CInt((GetFontWidth(CPlayer.friends.allFriends(tmpFriend).name, 1) - 10) * ScreenZoom), CInt(10 * ScreenZoom)), False) Then

                                    ' BuddiesSelected receives the combined-list position I, not
                                    ' the allFriends index tmpFriend.
                                    modUI_Buddies.BuddiesSelected = I

                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            Case modEnumerations.InputTypes.MouseUp
                ' Left Mouse
                If msButton = MOUSE.Left Then
                    ' A hit on the close button ends handling before any list button is checked.
                    If Input_CloseButton(UIEnum.BUDDIES) Then Return
                    For i As Integer = 1 To MAX_LIST
                        Dim buttonSelector As UShort = HandleMouseUpByWindow(UIEnum.BUDDIES, i, buttonID)
                        If buttonSelector = CUShort(GUIWindow(UIEnum.BUDDIES).button(1)) Then
                            If MyTargetType = TargetType.Player Then
                                modUI_Buddies.AddPlayerBuddies(MyTarget)
                            Else
                                ' If the player is not already typing, chat opens with the
                                ' add-friend command prefilled so a name can be typed.
                                If Not inString() Then
                                    OnChat = True
                                    modUI_Chat.MoveChat = 0
                                    UnicodeText = "/addfriend "
                                    sDialogue = UnicodeText
                                End If
                            End If
                        ElseIf buttonSelector = CUShort(GUIWindow(UIEnum.BUDDIES).button(2)) Then
                            modUI_Buddies.DelPlayerBuddies()
                        ElseIf buttonSelector = CUShort(GUIWindow(UIEnum.BUDDIES).button(3)) Then
                            ' Buttons 3 and 4 scroll up and down through the shared
                            ' modUI.UI_Buddies instance rather than through Me.
                            modUI.UI_Buddies.MouseWheel(False)
                        ElseIf buttonSelector = CUShort(GUIWindow(UIEnum.BUDDIES).button(4)) Then
                            modUI.UI_Buddies.MouseWheel(True)
                        ElseIf buttonSelector = CUShort(GUIWindow(UIEnum.BUDDIES).button(5)) Then
                            modUI_Buddies.FindPlayerBuddies()
                        ElseIf buttonSelector = CUShort(GUIWindow(UIEnum.BUDDIES).button(6)) Then
                            modUI_Buddies.PartyPlayerBuddies()
                        End If
                        ' HandleMouseUpByWindow sets buttonID when index i hit a button, which
                        ' ends the scan.
                        If buttonID = True Then Exit For
                    Next
                End If
            Case modEnumerations.InputTypes.MouseWheel
                ' Mouse Wheel
                If Not msButton = MOUSE.Middle Then Return
                MouseWheel(msWheelDown)
        End Select

    End Sub

    ''' <summary>
    ''' Moves Scroll by one row, and scrolling up stops at 0. Scrolling down counts the friends with
    ''' a non-empty name, whereas MouseInput counts by Class &gt; 0.
    ''' </summary>
    Private Sub MouseWheel(ByVal dirDown As Boolean)

        If dirDown = True Then
            Dim onlineFriend As UShort = 0

            For i As Integer = 1 To MAX_FRIENDS
                If Not String.IsNullOrEmpty(CPlayer.friends.allFriends(i).name) Then
                    onlineFriend += 1S
                End If
            Next
            ' Nothing for a UShort is 0, so with no named friends scrolling down does nothing.
            If onlineFriend = Nothing Then Exit Sub
            ' With 20 named friends, Scroll stops at 6: at 5, the check 5 + 15 < 21 allows a step,
            ' but at 6, 21 < 21 fails. Scroll never goes past 46.
            If Scroll < 46 Then
                If Scroll + ScrollMax < onlineFriend + 1 Then
                    Scroll += 1S
                End If
            End If
        Else
            If Scroll > 0 Then
                Scroll -= 1S
            End If
        End If
    End Sub
End Class
