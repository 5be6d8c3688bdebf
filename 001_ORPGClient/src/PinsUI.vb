' Draws a paged six-column grid of pins and turns clicks on it into a selection, page changes and
' requests sent with Send_Button. Draw and CheckSlot lay cells out the same way, 36 pixels apart
' from offset (16, 67), so CheckSlot finds the pin drawn under a point. Pin numbers are 1-based,
' the Pins and PlayerPin arrays are read at number minus one, and no pin above 50 is used.
Imports SFML.Graphics

Public Class PinsUI

    Public Const PinPerPage As Byte = 30
    Public Const PinTop As Byte = 67
    Public Const PinLeft As Byte = 16
    Public Const PinOffsetY As Byte = 4
    Public Const PinOffsetX As Byte = 4
    Public Const PinColumns As Byte = 6
    ''' <summary>
    ''' 1-based number of the selected pin; 0 means nothing is selected, and a click on empty space
    ''' keeps the previous value.
    ''' </summary>
    Public PinSelectedIndex As UInt16
    ''' <summary>
    ''' 1-based page; with 30 per page and the 50-pin ceiling, only pages 1 and 2 can hold pins.
    ''' </summary>
    Public PinPage As Byte = 1
    Public Scroll As Short
    Public Signal As Boolean

    Public Sub Draw(ByVal x As Integer, ByVal y As Integer, ByVal size As Vector2)

        Try


            RenderTexture(Tex_UI(GUIWindow(UIEnum.PINS).pic).graphic.texture, x, y, 0, 0, size.x, size.y, size.x, size.y, dfColor, GameWindow)

            DrawUITitle(UIEnum.Pins, New Vector2(x, y), Lang.Custom)

            Dim tempX As Integer
            Dim tempY As Integer
            Dim StartPin As Integer
            Dim FinishPin As Integer

            If PinPage > 1 Then
                StartPin = ((PinPage - 1) * 30) + 1
            Else
                StartPin = 1
            End If

            FinishPin = PinPerPage * PinPage

            For i As Integer = StartPin To FinishPin
                If i > 50 Then Exit For
                ' Drawing stops at the first pin without an item, so any pins after a gap are
                ' never shown.
                If Pins(i - 1).Item = 0 Then Exit For
                ' The position within the page, i - (StartPin - 1), picks the cell: on page 2, pin
                ' 38 is position 8, giving column 1 and row 1, so it lands 36 pixels right of and
                ' 36 below the first cell.
                tempX = x + PinLeft + ((PinOffsetX + 32) * (((i - (StartPin - 1)) - 1) Mod PinColumns))
                tempY = y + PinTop + ((PinOffsetY + 32) * (((i - (StartPin - 1)) - 1) \ PinColumns))

                If PinSelectedIndex = i Then
                    RenderTexture(Tex_White, tempX, tempY, 32, 0, 32, 32, 32, 32, ColorRGBA(0, 100, 0, 200), GameWindow)
                End If

                ' Pins the player owns are drawn in the normal colour; the others get a
                ' translucent white tint.
                DrawItemIcon(Pins(i - 1).Item, New Vector2(tempX, tempY), CType(IIf(PlayerPin(i - 1), dfColor, ColorRGBA(255, 255, 255, 100)), Color))


                If Player(MyIndex).Pin = i Then
                    DrawFonte("E", getColor.Yellow, tempX + 4, tempY - 4)
                End If
            Next

            DrawFonte(PinPage.ToString(), dfColor, AlignCenter(PinPage.ToString, x + 125, 1), y + 42)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the 1-based number of the pin under the point, or 0 when no drawn pin is hit.
    ''' </summary>
    Public Function CheckSlot(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim Slot As Integer
        Dim tempX As Integer
        Dim tempY As Integer
        Dim StartPin As Integer
        Dim FinishPin As Integer

        Try

            Dim WindowX As Integer = GUIWindow(UIEnum.PINS).X
            Dim WindowY As Integer = GUIWindow(UIEnum.PINS).Y

            If PinPage > 1 Then
                StartPin = ((PinPage - 1) * 30) + 1
            Else
                StartPin = 1
            End If

            FinishPin = PinPerPage * PinPage

            For i As Integer = StartPin To FinishPin

                If i > 50 Then Exit For

                If Pins(i - 1).Item > 0 Then
                    With GUIWindow(UIEnum.PINS)
                        ' With Zoom set, every offset of the Draw layout is multiplied by
                        ' ScreenZoom; the 32-pixel hit box below is scaled in both cases.
                        If .Zoom Then
                            tempX = WindowX + (16 * ScreenZoom) + ((((4 * ScreenZoom) + (32 * ScreenZoom))) * (((i - (StartPin - 1)) - 1) Mod 6))
                            tempY = WindowY + (67 * ScreenZoom) + ((((4 * ScreenZoom) + (32 * ScreenZoom))) * (((i - (StartPin - 1)) - 1) \ 6))
                        Else
                            tempX = WindowX + 16 + ((4 + 32) * (((i - (StartPin - 1)) - 1) Mod 6))
                            tempY = WindowY + 67 + ((4 + 32) * (((i - (StartPin - 1)) - 1) \ 6))
                        End If
                    End With

                    If IsTriggerBox(New Vector2(x, y), New Vector2(tempX, tempY), New Vector2(32 * ScreenZoom, 32 * ScreenZoom)) Then
                        Slot = i
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        Return Slot
    End Function
    Public Sub Input(ByVal myButton As Byte, ByVal Handle As Byte)

        Select Case Handle
            Case InputTypes.MouseDown
                If Not HandleMouseDownByWindow(UIEnum.PINS, 50) Then

                    Dim IndexSelected As Integer = UI_Pins.CheckSlot(GlobalX, GlobalY)
                    If IndexSelected > 0 Then
                        PinSelectedIndex = IndexSelected
                    End If

                End If
            Case InputTypes.MouseUp
                If Input_CloseButton(UIEnum.Pins) Then Exit Sub
                Dim B As Boolean

                If myButton = 1 Then
                    For i As Integer = 1 To 50
                        ' Each window button is tried in turn, and the loop ends once B comes back
                        ' True.
                        Select Case HandleMouseUpByWindow(UIEnum.PINS, i, B)
                            Case GUIWindow(UIEnum.PINS).button(ButtonEnum.pin_joinCall)
                                ' A selection of 0 gives -1 here, so both actions need a selected
                                ' pin. That pin must also be owned according to PlayerPin, or text
                                ' 292 is logged in red.
                                If PinSelectedIndex - 1 < 0 Then Exit Sub
                                If Not PlayerPin(PinSelectedIndex - 1) Then
                                    CheckLogMsg(GetText(292), getColor.Red)
                                    Exit Sub
                                End If
                                ' The join request carries the 0-based index and is skipped when
                                ' the selected pin is already the player's Pin.
                                If Player(MyIndex).Pin <> PinSelectedIndex Then
                                    Send_Button(UIEnum.Pins, 1, PinSelectedIndex - 1)
                                End If
                            Case GUIWindow(UIEnum.PINS).button(ButtonEnum.pin_delete)
                                If PinSelectedIndex - 1 < 0 Then Exit Sub
                                If Not PlayerPin(PinSelectedIndex - 1) Then
                                    CheckLogMsg(GetText(292), getColor.Red)
                                    Exit Sub
                                End If

                                ' A pin that is the player's current emoticon is not deleted;
                                ' otherwise the request goes out as action 2.
                                If Player(MyIndex).Emoticon.isPin And Player(MyIndex).Emoticon.Num = PinSelectedIndex Then
                                    Exit Sub
                                End If
                                Send_Button(UIEnum.Pins, 2, PinSelectedIndex - 1)
                            Case GUIWindow(UIEnum.PINS).button(ButtonEnum.pin_backward)
                                If PinPage > 1 Then
                                    PinPage -= 1
                                End If
                            Case GUIWindow(UIEnum.PINS).button(ButtonEnum.pin_forward)
                                ' PinPage * 30 is both the guard and the 0-based index of the next
                                ' page's first pin. Page 1 checks Pins(30), and page 2 gives 60,
                                ' which fails, so moving forward needs pin 31 to hold an item.
                                If ((PinPage * PinPerPage)) <= 50 Then
                                    If Pins(PinPage * PinPerPage).Item > 0 Then
                                        PinPage += 1
                                    End If
                                End If
                        End Select

                        If B Then Exit For
                    Next
                End If
        End Select
    End Sub
End Class
