''' <summary>
''' Handles mouse input for the help window and its scroll offset. A press that no window element
''' takes is hit-tested against the visible help titles, and a title that CanShowHelp allows becomes
''' selected and starts its tutorial. On release, two window buttons scroll the list, and wheel
''' events scroll it the same way.
''' </summary>
Public Class HelpUI
    Public Scroll As Short

    Public Sub MouseInput(ByVal msButton As Byte, ByVal msAction As Byte, Optional ByVal msWheelDown As Boolean = False)
        Dim buttonPressed As Boolean
        Select Case msAction
            Case modEnumerations.InputTypes.MouseDown, InputTypes.DoubleClick
                ' Left Mouse
                Dim button As UShort
                If HandleMouseDownByWindow(UIEnum.HELP, MAX_LIST, button) = False Then
                    If msButton = MOUSE.Left Then
                        For i As Integer = 1 To modUI_Help.MaxHelpItems
                            ' This reduces to i > Scroll, so titles Scroll + 1 through Scroll +
                            ' MaxHelpList are tested; the first visible title sits one 18-pixel
                            ' row below the 20-pixel top.
                            If (i > modUI.UI_Help.Scroll - (i - modUI.UI_Help.Scroll)) And (i < (modUI.UI_Help.Scroll + (modUI_Help.MaxHelpList + 1))) Then
                                Dim X As Integer = GetUIPos(UIEnum.HELP).x + (19 * ScreenZoom)
                                Dim Y As Integer = GetUIPos(UIEnum.HELP).y + (20 * ScreenZoom) + ((i - modUI.UI_Help.Scroll) * (18 * ScreenZoom))

                                ' The width comes from the title in the client language after
                                ' ReplaceText with the class name; Help is zero-based, hence i -
                                ' 1.
                                If IsTriggerBox(New Vector2(GlobalX, GlobalY), _
                                       New Vector2(X, Y), _
                                       New Vector2(CInt(GetFontWidth(ReplaceText(modUI_Help.Help(i - 1).name(CInt(GetClientLanguage())), {GetClassName(CType(MyIndex, Byte))}), 1) * ScreenZoom), 10 * ScreenZoom), False) Then
                                    ' Titles that CanShowHelp rejects are skipped and the loop
                                    ' goes on.
                                    If CanShowHelp(CByte(i - 1)) Then
                                        ' HelpSelected keeps the one-based i, while CreateTutorial
                                        ' gets the zero-based index.
                                        modUI_Help.HelpSelected = i
                                        CreateTutorial(CUShort(i - 1))
                                        Exit For
                                    End If
                                End If
                            End If
                        Next i
                    End If
                End If
            Case modEnumerations.InputTypes.MouseUp
                ' Left Mouse
                If Not msButton = MOUSE.Left Then Return
                If Input_CloseButton(UIEnum.HELP) Then Return
                For i As Integer = 1 To MAX_LIST
                    Dim buttonSelector As UShort = HandleMouseUpByWindow(UIEnum.HELP, i, buttonPressed)
                    If buttonSelector = CUShort(GUIWindow(UIEnum.HELP).button(1)) Then
                        MouseWheel(False)
                    ElseIf buttonSelector = CUShort(GUIWindow(UIEnum.HELP).button(2)) Then
                        MouseWheel(True)
                    End If
                    ' The scan stops at the first index that reports a button hit.
                    If buttonPressed Then Exit For
                Next
            Case modEnumerations.InputTypes.MouseWheel
                ' Mouse Wheel
                If Not msButton = MOUSE.Middle Then Return
                MouseWheel(msWheelDown)
        End Select

    End Sub

    ''' <summary>
    ''' Scrolling up stops at 0. With MaxHelpItems 20 and MaxHelpList 10, scrolling down stops at 11
    ''' because 11 + 10 &lt; 21 fails.
    ''' </summary>
    Private Sub MouseWheel(ByVal dirDown As Boolean)
        If dirDown = True Then
            ' Down is allowed only while Scroll is below MaxHelpItems - 4 and Scroll + MaxHelpList
            ' is below MaxHelpItems + 1.
            If Scroll < modUI_Help.MaxHelpItems - 4 Then
                If Scroll + modUI_Help.MaxHelpList < modUI_Help.MaxHelpItems + 1 Then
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
