''' <summary>
''' Shows the player's four element slots with their bonus chances and points, and lets a click
''' select a slot. DrawUI_Elements reads PlayerElement, GetPlayerElementChance and GetPlayerElement
''' to lay out an icon row, a 2 x 2 bonus grid and two point columns. It highlights the slot whose
''' Num equals Selected. Input_Elements hit-tests the same icon boxes, scaled by ScreenZoom, and
''' writes the slot index into Selected.
''' </summary>
Module modUI_Elements
    ''' <summary>
    ''' Fire to Electricity take the values 1 to 4 and Count is 5. freeze and burn are aliases for
    ''' the values of Ice and Fire.
    ''' </summary>
    Public Enum Elements 'Work Together
        None = 0
        Fire = 1
        Ice
        Nature
        Electricity
        Count
        freeze = Ice
        burn = Fire
    End Enum

    Sub DrawUI_Elements(X As Integer, Y As Integer, Size As Vector2)
        Dim Width As Integer,
            Height As Integer,
            TempY As Integer,
            TempX As Integer,
            TextCaption As String,
            Point As Integer,
            Icon As Integer,
            CColor As SFML.Graphics.Color

        With GUIWindow(61)
            Width = Size.x
            Height = Size.y

            Dim vPos As New Vector2(X, Y)

            'Draw main form background
            RenderTexture(Tex_UI(.pic).graphic.texture, vPos.x, vPos.y, 0, 0, Width, Height, Width, Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            'Titulo
            DrawUITitle(UIEnum.Elements, vPos, Lang.Custom, Nothing, 4)

            'Boosteable Description
            DrawFonte(GetText(605, Nothing), ColorRGBA(90, 20, 77, 255), vPos.x + 29, vPos.y + 84, 0, GameWindow, False, 3, 11, 170, 1.0F)


            'Draw Elements
            For i = 1 To 4
                ' An Icon of 0 marks an empty slot, drawn tinted opaque black. Frames are 30 x 41,
                ' and slots sit 34 pixels apart.
                Icon = PlayerElement(i).Icon
                CColor = IIf(Icon > 0, dfColor, ColorRGBA(0, 0, 0, 255))
                RenderTexture(Tex_Misc(46), vPos.x + 25 + (i - 1) * 34, vPos.y + 39, ((Icon - 1) * 30), 0, 30, 41, 30, 41, CColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' Input_Elements stores the slot index, so the highlight appears only when a
                ' slot's Num equals its index.
                If Selected = PlayerElement(i).Num Then
                    RenderTexture(Tex_Misc(11), vPos.x + 26 + (i - 1) * 34, vPos.y + 40, 0, 0, 28, 39, 28, 39, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
            Next

            For i = 1 To 4
                ' Bonuses fill a 2 x 2 grid, each right-aligned at its column edge. Example: slot
                ' 3 is row 1, column 0, which gives x + 123 and y + 148.
                TempY = vPos.y + 128 + 20 * ((i - 1) \ 2)
                TempX = vPos.x + 123 + 104 * ((i - 1) Mod 2)
                TextCaption = String.Format("+{0}", GetPlayerElementChance(i))
                DrawFonte(TextCaption, dfColor, rightAlign(TextCaption, TempX, 1), TempY, 0, GameWindow, False, 1, 0, 0, 1.0F)
            Next

            DrawFonte(GetText(608, Nothing), ColorRGBA(90, 20, 77, 255), vPos.x + 29, vPos.y + 171, 0, GameWindow, False, 3, 0, 0, 1.0F)
            For i = 1 To 8
                Point = 0
                ' Slots 1 to 4 list points in the left column, showing 0 for empty slots. Rows 5
                ' to 8 always show 0 in the right column. Both columns start at y + 194 with
                ' 20-pixel rows.
                If Not i > 4 Then
                    If PlayerElement(i).Icon > 0 Then
                        Point = GetPlayerElement(MyIndex, i)
                    Else
                        Point = 0
                    End If
                    DrawFonte(Point.ToString, dfColor, rightAlign(Point.ToString, vPos.x + 122, 1), vPos.y + 194 + ((i - 1) * 20), 0, GameWindow, False, 1, 0, 0, 1.0F)
                Else
                    Point = 0
                    DrawFonte(Point.ToString, dfColor, rightAlign(Point.ToString, vPos.x + 226, 1), vPos.y + 194 + ((i - 5) * 20), 0, GameWindow, False, 1, 0, 0, 1.0F)
                End If
            Next
        End With
    End Sub

    Sub Input_Elements(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim MousePos As Vector2
        Select Case Handle
            Case 1
                If Not HandleMouseDownByWindow(61, 50, 0) Then
                    Select Case myButton
                        Case 1
                            For i = 1 To 4
                                ' Uses the same 26 and 40 offsets and 34-pixel spacing as the
                                ' highlight, each multiplied by ScreenZoom to match the zoomed
                                ' window.
                                MousePos = New Vector2((GetUIPos(UIEnum.Elements, False).x + 26.0F * ScreenZoom + ((i - 1) * (34.0F * ScreenZoom))), (GetUIPos(UIEnum.Elements, False).y + 40.0F * ScreenZoom))
                                If (IsTriggerBox(New Vector2(GlobalX, GlobalY), MousePos, New Vector2(30.0F * ScreenZoom, 41.0F * ScreenZoom), False)) Then
                                    ' Slots beyond PlayerClasses.Mage.ElementCount cannot be
                                    ' selected.
                                    If i <= PlayerClasses.Mage.ElementCount Then
                                        Selected = CByte(i)
                                    End If
                                End If
                            Next
                    End Select
                End If
            Case 2
                ' On release, only the close button is checked.
                If Input_CloseButton(UIEnum.Elements, True) Then Exit Sub
        End Select
    End Sub
End Module
