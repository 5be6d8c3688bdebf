' Draws the hunter's arrow window and quiver and handles arrow selection.
' PlayerClasses.Hunter.Arrow holds four quiver slots, indexed 0 to 3. The shared Selected index
' chooses which slot DrawUI_Arrows describes and DrawQuiver frames. Input_Arrows sets Selected
' from the clicked button and, on a right click, passes it to Send_Button once a free inventory
' slot exists for that arrow item.
Option Explicit On

Module modUI_Hunter

    Public Sub DrawUI_Arrows(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Dim Text As String
        Dim sNum As String

        RenderTexture(Tex_UI(GUIWindow(UIEnum.ARROWS).pic).graphic.texture, X, Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        Call DrawUITitle(UIEnum.ARROWS, New Vector2(X, Y), Lang.Custom, Nothing, 4)
        DrawQuiver(X + 30, Y + 41)

        sNum = GetText(611, Nothing)
        DrawFonte(sNum, dfColor, AlignCenter(sNum, X + 206, 8), Y + 33, 0, GameWindow, False, 8, 0, 0, 1)

        ' The extra projectile image appears only from level 40 upward.
        If Player(MyIndex).GetLevel() >= 40 Then RenderTexture(Tex_Projectil(25), X + 188, Y + 53, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

        DrawFonte(GetText(606, Nothing), ColorRGBA(90, 20, 77, 255), X + 25, Y + 93, 0, GameWindow, False, 3, WordWrap.Enabled, 170, 1)

        ' Draw arrow atributes
        Text = GetItemName(PlayerClasses.Hunter.Arrow(Selected).Num, 0)

        ' A missing item name is shown as "???" rather than as empty text.
        If String.IsNullOrEmpty(Text) Then Text = "???"

        DrawFonte(Text, ColorRGBA(90, 20, 77, 255), AlignCenter(Text, X + 128, 3), Y + 145, 0, GameWindow, False, 3, 0, 0, 1)

        ' The stats form a 2x2 grid, with columns at X + 123 and X + 230 and rows at Y + 168 and Y
        ' + 188, each value right-aligned to its column; p = 3 lands in column 0, row 1 and shows
        ' Speed.
        For p = 1 To 4
            Dim J As Integer = X + 123 + 107 * ((p - 1) Mod 2)
            Dim I2 As Integer = Y + 168 + 20 * ((p - 1) \ 2)
            With Projectil(Item(PlayerClasses.Hunter.Arrow(Selected).Num).ProjecTil)
                Select Case p
                    Case 1
                        Text = .Damage.ToString()
                    Case 2
                        Text = .Int(2)
                    Case 3
                        Text = .Speed.ToString()
                    Case 4
                        ' CInt rounds the range to a whole number before the "m" suffix is added.
                        Text = String.Format("{0}m", Math.Round(CDec(CInt(.Range))))
                    Case Else
                        Text = "0"
                End Select
            End With
            DrawFonte(Text, dfColor, rightAlign(Text, J, 1), I2, 0, GameWindow, False, 1, 0, 0, 1)
        Next

    End Sub

    Public Sub DrawQuiver(ByVal X As Integer, ByVal Y As Integer)
        Dim Value As Long
        ' Slots are 34 px apart. A slot with Num 0 draws no icon or count but can still get the
        ' selection frame.
        For p = 0 To 3
            With PlayerClasses.Hunter.Arrow(p)
                If .Num > 0 Then
                    ' get the data
                    Value = .Value

                    ' draw icon
                    If Item(.Num).Pic > 0 And Item(.Num).Pic <= GraphicFiles(MyTexture.item).Max Then
                        DrawItemIcon(.Num, New Vector2(X + 11 + (p * 34), Y + 2), dfColor, 0, Nothing, 0, Flip.Normal, False)
                    End If

                    ' draw amount
                    Dim txt As String = Value
                    ' Counts of 1000 or less are drawn in red.
                    Dim clr As SFML.Graphics.Color = IIf(Value > 1000, dfColor, getColor.Red)
                    DrawFonte(txt, clr, AlignCenter(Value, X + 29 + (p * 34), 8), Y + 28, 0, GameWindow, False, 8, 0, 0, 1)

                End If
                If p = Selected Then
                    ' The frame is drawn at full 32x32 when chatShowLine holds "|" and as an inset
                    ' 30x30 otherwise, so it changes whenever chatShowLine does.
                    RenderTexture(Tex_UI(174).graphic.texture, X + 11 + (p * 34) + IIf(chatShowLine = "|", 0, 1), Y + 2 + IIf(chatShowLine = "|", 0, 1), 32, 0, IIf(chatShowLine = "|", 32, 30), IIf(chatShowLine = "|", 32, 30), 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
            End With
        Next
    End Sub

    Public Sub Input_Arrows(ByVal myButton As Byte, ByVal Handle As Byte)
        Dim sMsg As String
        Dim bClick As Boolean
        Select Case Handle
            Case 1
                If Not HandleMouseDownByWindow(UIEnum.ARROWS, 50, 0) Then
                    Select Case myButton
                        Case 1
                            Exit Sub
                        Case 2
                            Exit Sub
                    End Select
                End If
            Case 2
                If Input_CloseButton(UIEnum.ARROWS, True) Then Exit Sub
                For i = 1 To 50
                    Dim b = HandleMouseUpByWindow(UIEnum.ARROWS, i, bClick)
                    Select Case b
                        ' This range needs button(1) through button(4) to be consecutive ascending
                        ' ids. The offset from button(1) gives Selected a value from 0 to 3; for
                        ' example, button(1) + 2 selects slot 2.
                        Case GUIWindow(UIEnum.ARROWS).button(1) To GUIWindow(UIEnum.ARROWS).button(4)
                            Selected = CByte(b - GUIWindow(UIEnum.ARROWS).button(1))
                            ' Any mouse button selects a slot, but only a right click (2) also
                            ' sends the selection, and only if FindOpenInvSlot finds room for the
                            ' arrow item; otherwise text 23 is logged.
                            If myButton = 2 Then
                                If FindOpenInvSlot(PlayerClasses.Hunter.Arrow(Selected).Num, 0) = 0 Then
                                    sMsg = GetText(23, Nothing)
                                    CreateLogMsg(sMsg, getColor.Red)
                                    Exit Sub
                                End If
                                Send_Button(UIEnum.HUNTER, 0, Selected, Nothing, 0)
                            End If
                    End Select
                    If bClick Then Exit For
                Next
        End Select
    End Sub

End Module
