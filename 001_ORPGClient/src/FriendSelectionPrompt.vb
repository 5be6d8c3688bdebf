' Shows a scrollable list of friends from which one is picked and handed to a caller-supplied
' callback together with an inventory slot. OpenPrompt stores the callback, opens the window,
' subscribes to the game window's wheel and button events, and copies friend slots with Class
' above zero into friendList. HandleInput tries the window buttons first and otherwise hit-tests
' the friend rows to set selectedFriend. Draw renders the visible rows and records the position
' HandleWheelMove uses for its hit area. HandleClose clears the state, unsubscribes and closes the
' window; it is reached by OK with a selection or by cancel.
Partial Public Class FriendSelectionPrompt

    ' Variables
    Private friendList As New List(Of PlayerLocal.CharFriends.CharFriendsCharacter)
    ''' <summary>
    ''' Number of rows drawn and hit-tested at once; it is also the slack in the scroll-down limit.
    ''' </summary>
    Private maxFriendsOnScreen As Integer = 14
    ''' <summary>
    ''' Starts as a new empty record so its name can be read before any friend is chosen.
    ''' </summary>
    Private selectedFriend As PlayerLocal.CharFriends.CharFriendsCharacter = New PlayerLocal.CharFriends.CharFriendsCharacter
    Private selectedInvSlot As UShort
    Private scrollPosition As Short = 0
    ''' <summary>
    ''' Receives the chosen friend and selectedInvSlot when OK is pressed.
    ''' </summary>
    Private callbackFunction As Action(Of Object, UShort)
    ''' <summary>
    ''' Top-left of the window as last drawn; the wheel hit area is offset from it.
    ''' </summary>
    Private promptPosition As Vector2

    ' Constructor
    Public Sub New(Optional ByVal selectedInvSlot As UShort = 0)
        ' Set Variables
        Me.selectedInvSlot = selectedInvSlot
    End Sub

    ''' <summary>
    ''' The handlers added here are removed in HandleClose, so an open prompt keeps receiving
    ''' input until it is closed.
    ''' </summary>
    Public Sub OpenPrompt(ByVal callbackFunction As Action(Of Object, UShort))
        ' Set the callback function
        Me.callbackFunction = callbackFunction
        ' Set the friend list
        initUI(modEnumerations.UIEnum.FRIENDSELECTIONPROMPT)
        ' Handlers are attached only when inString() is false. Removing them before adding keeps
        ' one subscription each if the prompt is reopened.
        If Not inString() Then
            RemoveHandler GameWindow.MouseWheelScrolled, AddressOf HandleWheelMove
            RemoveHandler GameWindow.MouseButtonPressed, AddressOf HandleInput
            AddHandler GameWindow.MouseWheelScrolled, AddressOf HandleWheelMove
            AddHandler GameWindow.MouseButtonPressed, AddressOf HandleInput
            ' Entries are appended to whatever friendList already holds; HandleClose is what
            ' empties it.
            For i As Integer = 0 To MAX_FRIENDS
                If CPlayer.friends.allFriends(i).Class > 0 Then
                    friendList.Add(CPlayer.friends.allFriends(i))
                End If
            Next
            GUIAction(modEnumerations.UIEnum.FRIENDSELECTIONPROMPT, False)
        End If

    End Sub

    ''' <summary>
    ''' Returns True once HandleMouseUpByWindow reports a hit for some index, so the press is not
    ''' also treated as a row click. Other mouse buttons fall through and return the default False.
    ''' </summary>
    Private Function HandleButtonPress(ByVal button As Byte) As Boolean
        Dim buttonPressed As Boolean
        ' Left Mouse
        If button = SFML.Window.Mouse.Button.Left Then
            For i As Integer = 1 To MAX_LIST
                Dim buttonID As UShort = HandleMouseUpByWindow(UIEnum.FRIENDSELECTIONPROMPT, i, buttonPressed)
                ' "Ok" button
                If buttonID = CUShort(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).button(1)) Then
                    If Not IsNothing(callbackFunction) Then
                        ' Pressing OK with no chosen name logs message 741 in red and leaves the
                        ' prompt open.
                        If Not String.IsNullOrEmpty(selectedFriend.name) Then
                            callbackFunction.Invoke(selectedFriend, selectedInvSlot)
                            HandleClose()
                        Else
                            CheckLogMsg(GetText(741), getColor.Red)
                        End If
                    End If
                ElseIf buttonID = CUShort(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).button(2)) Then
                    HandleClose()
                ElseIf buttonID = CUShort(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).button(3)) Then
                    ' Button 3 passes +1, which scrolls up; button 4 passes -1, which scrolls
                    ' down.
                    SetScrollPosition(1)
                ElseIf buttonID = CUShort(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).button(4)) Then
                    SetScrollPosition(-1)
                End If
                If buttonPressed Then
                    Return True
                End If
            Next i
            Return False
        End If
    End Function

    Private Sub HandleFriendSelection(ByVal mouseX As Integer, ByVal mouseY As Integer)
        Dim realMouseX As Integer = mouseX * ScreenZoom
        Dim realMouseY As Integer = mouseY * ScreenZoom
        Dim button As UShort
        ' Row selection runs only when no window element takes the press; SelectFriend reads
        ' curCursor rather than the event coordinates.
        If HandleMouseDownByWindow(UIEnum.FRIENDSELECTIONPROMPT, MAX_LIST, button) = False Then
            SelectFriend()
        End If
    End Sub

    Private Sub HandleWheelMove(sender As Object, wheelEvent As SFML.Window.MouseWheelScrollEventArgs)
        Dim delta As Single = wheelEvent.Delta
        ' The wheel only counts inside a 155 by 259 box placed 12,32 from promptPosition; these
        ' values are not multiplied by ScreenZoom.
        Dim promptRectSize As Vector2 = New Vector2(155, 259)
        Dim promptRectPos As Vector2 = New Vector2(promptPosition.x + 12, promptPosition.y + 32)
        If IsTriggerBox(New Vector2(wheelEvent.X, wheelEvent.Y), promptRectPos, promptRectSize) Then
            ' A positive delta scrolls up; a zero or negative delta scrolls down.
            SetScrollPosition(delta)
        End If
    End Sub

    ''' <summary>
    ''' Mouse presses on the game window while the prompt is open: a window button first, else a
    ''' friend row.
    ''' </summary>
    Private Sub HandleInput(sender As Object, buttonEvent As SFML.Window.MouseButtonEventArgs)
        If Not HandleButtonPress(CByte(buttonEvent.Button)) Then
            HandleFriendSelection(buttonEvent.X, buttonEvent.Y)
        End If
    End Sub

    Private Sub HandleClose()
        friendList.Clear()
        selectedFriend = Nothing
        selectedInvSlot = Nothing
        scrollPosition = 0
        callbackFunction = Nothing
        ' Removing these handlers is what stops the prompt reacting to input after it closes.
        RemoveHandler GameWindow.MouseWheelScrolled, AddressOf HandleWheelMove
        RemoveHandler GameWindow.MouseButtonPressed, AddressOf HandleInput
        CloseUI(UIEnum.FRIENDSELECTIONPROMPT)
    End Sub

    ''' <summary>
    ''' Scrolling down needs scrollPosition below Count - 4 and scrollPosition + 14 below Count;
    ''' with 20 friends, it stops at 6 because 6 + 14 &lt; 20 fails.
    ''' </summary>
    Private Sub SetScrollPosition(ByVal movementDirection As Single)
        If movementDirection > 0 Then ' Scroll up
            If scrollPosition > 0 Then
                scrollPosition -= 1
            End If
        Else ' Scroll down
            If scrollPosition < friendList.Count - 4 Then
                If (scrollPosition + maxFriendsOnScreen) < friendList.Count Then
                    scrollPosition += 1
                End If
            End If
        End If
    End Sub

    Private Sub SelectFriend()
        Dim I As Byte
        For Each [friend] In friendList
            ' This reduces to I >= scrollPosition, so the 14 rows from the offset are tested.
            If (I >= scrollPosition - (I - scrollPosition)) And (I < (scrollPosition + maxFriendsOnScreen)) Then
                Dim X As Integer = GetUIPos(modEnumerations.UIEnum.FRIENDSELECTIONPROMPT).x + (25 * ScreenZoom)
                Dim Y As Integer = GetUIPos(modEnumerations.UIEnum.FRIENDSELECTIONPROMPT).y + (25 * ScreenZoom) + (((I - scrollPosition) + 1) * (18 * ScreenZoom))
                Dim checkBounds As Vector2 = New Vector2(X, Y)
                ' The width is the name's font width times ScreenZoom and the height is 10.
                Dim checkSize As Vector2 = New Vector2(GetFontWidth([friend].name, 1) * ScreenZoom, 10)
                If IsTriggerBox(New Vector2(curCursor.x, curCursor.y), checkBounds, checkSize, False) Then
                    ' The first row under the cursor wins; a click that hits no row keeps the
                    ' previous choice.
                    selectedFriend = [friend]
                    Exit For
                End If
            End If
            I += 1
        Next
    End Sub

    ''' <summary>
    ''' Offsets here are not multiplied by ScreenZoom. Recording promptPosition means wheel input
    ''' uses the window position from the last draw.
    ''' </summary>
    Public Sub Draw(ByVal x As Integer, ByVal y As Integer, ByVal size As Vector2)
        ' background window
        RenderTexture(Tex_UI(GUIWindow(UIEnum.FRIENDSELECTIONPROMPT).pic).graphic.texture, x, y, 0, 0, size.x, size.y, size.x, size.y, dfColor, GameWindow)
        DrawUITitle(UIEnum.FRIENDSELECTIONPROMPT, New Vector2(x, y))
        ' scroll bar
        DrawScrollBar(New Vector2(x + 151, y + 57), ColorRGBA(90, 20, 77, 255), scrollPosition, friendList.Count - maxFriendsOnScreen, 187)
        ' Load up promptPosition
        promptPosition = New Vector2(x, y)
        ' items
        Dim I As Integer = 0
        Dim colorType As SFML.Graphics.Color
        For Each [friend] As PlayerLocal.CharFriends.CharFriendsCharacter In friendList
            If ((I >= scrollPosition) And (I < (scrollPosition + maxFriendsOnScreen))) Then
                ' The selection is matched by name, so every row with that name is drawn yellow.
                colorType = IIf([friend].name = selectedFriend.name, getColor.Yellow, dfColor)
                DrawFonte([friend].name, colorType, x + 25, y + 25 + ((I - scrollPosition + 1) * 18), render:=GameWindow)
            End If
            I += 1
        Next
    End Sub

End Class
