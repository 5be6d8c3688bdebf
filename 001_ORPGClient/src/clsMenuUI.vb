''' <summary>
''' Maps a menu render state to a GUI window number, then uses that number to place buttons on
''' screen and to collect the window's button ids. GetNum does the state-to-window lookup and is
''' called again inside GetPos and GetButtonList, so both follow whatever RenderState holds at call
''' time. Window 46 is handled specially: it also uses the buttons and screen origin of window 49.
''' </summary>
Public Class clsMenuUI
    Public RenderState As Byte

    ''' <summary>
    ''' Main UI's
    ''' </summary>
    Public Sub New(nState As Byte)
        RenderState = nState
    End Sub

    ''' <summary>
    ''' Fixed lookup from RenderState to window number, e.g. state 9 gives 45 and state 4 gives 46;
    ''' any state not listed, including unexpected bytes, falls back to 84.
    ''' </summary>
    Public Function GetNum() As Integer
        Select Case RenderState
            Case 9 : Return 45
            Case 17 : Return 69
            Case 0 : Return 48
            Case 13 : Return 27
            Case 14 : Return 28
            Case 10 : Return 47
            Case 4 : Return 46
            Case 15 : Return 34
            Case 18 : Return 70
            Case 19 : Return 71

            Case Else : Return 84
        End Select
    End Function

    ''' <summary>
    ''' Returns the button's absolute screen position: the owning window's screen origin plus the
    ''' button's offset, with the offset scaled when that window is zoomed.
    ''' </summary>
    Public Function GetPos(buttonNum As Integer) As Vector2
        Dim frmNum As Integer = GetNum()
        Dim ButtonPos As Vector2
        Dim uiNum As Integer

        Select Case frmNum
            Case 46
                ' For window 46, button numbers up to 22 are placed relative to window 49, while
                ' higher numbers are placed relative to window 46 itself.
                If buttonNum > 22 Then
                    uiNum = GetNum()
                Else
                    uiNum = 49
                End If

                ' With zoom on, the offset is multiplied by ScreenZoom, so a button at X 10 with
                ' ScreenZoom 2 sits 20 pixels right of the window origin.
                If GUIWindow(uiNum).Zoom Then
                    ButtonPos = New Vector2(Buttons(buttonNum).X * ScreenZoom, Buttons(buttonNum).y * ScreenZoom)
                Else
                    ButtonPos = New Vector2(Buttons(buttonNum).X, Buttons(buttonNum).y)
                End If

                Return New Vector2(getScreenPositionX(uiNum, 0, False) + ButtonPos.x, getScreenPositionY(uiNum, 0, False) + ButtonPos.y)
            Case Else
                If GUIWindow(GetNum()).Zoom Then
                    ButtonPos = New Vector2(Buttons(buttonNum).X * ScreenZoom, Buttons(buttonNum).y * ScreenZoom)
                Else
                    ButtonPos = New Vector2(Buttons(buttonNum).X, Buttons(buttonNum).y)
                End If

                Return New Vector2(getScreenPositionX(GetNum(), 0, False) + ButtonPos.x, getScreenPositionY(GetNum(), 0, False) + ButtonPos.y)
        End Select
    End Function

    ''' <summary>
    ''' Appends one id by reallocating the array one slot larger each call; a Nothing array becomes
    ''' a one-element array holding the id.
    ''' </summary>
    Public Sub AddButton(ByRef buttonList() As Integer, buttonNum As Integer)
        If IsNothing(buttonList) Then
            ReDim buttonList(0)
        Else
            ReDim Preserve buttonList(UBound(buttonList) + 1)
        End If

        buttonList(UBound(buttonList)) = buttonNum
    End Sub

    ''' <summary>
    ''' Scans button slots 0 to 50 and returns Nothing when no slot holds a positive id; ids are not
    ''' deduplicated.
    ''' </summary>
    Public Function GetButtonList() As Integer()
        Dim g() As Integer = Nothing

        For i As Integer = 0 To 50
            If GUIWindow(GetNum()).button(i) > 0 Then
                AddButton(g, GUIWindow(GetNum()).button(i))
            End If

            'If Menu uses other Menu list too
            If GetNum() = 46 And GUIWindow(49).button(i) > 0 Then
                ' Window 49's ids are interleaved slot by slot with window 46's own ids, not
                ' appended after them.
                AddButton(g, GUIWindow(49).button(i))
            End If
        Next

        Return g
    End Function
End Class
