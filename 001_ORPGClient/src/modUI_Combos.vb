' Draws and drives the combo window, which is shown only to KnightFree players. The window holds
' an 18-spell grid of PlayerCombo entries and a three-slot ComboCache row that the player fills by
' dragging. A left press on a grid slot records it in DragComboSlot, which hides that icon while
' drawing, and releasing over a cache slot copies the spell through SetCombo, which refuses spells
' absent from the grid. isComboSlot supplies the hit test for both rows and for the hover
' description. The save button sends the combo to the server, and cancel refills the cache from
' the first three grid spells.
#Region "Option Explicit"
Option Explicit On
Option Strict Off
#End Region

Imports dso_client_lib

Module modUI_Combos

    ''' <summary>
    ''' These are the grid layout values: the left and top of the first cell and the gaps between
    ''' 32-pixel cells. The drawing and hit-test code repeat the same numbers inline.
    ''' </summary>
    Private Const ComboLeft As Byte = 19
    Private Const ComboTop As Byte = 179
    Private Const ComboOffsetX As Byte = 4
    Private Const ComboOffsetY As Byte = 3

#Region "Processes"

    Public Sub DrawUI_Combos(ByVal X As Integer, ByVal Y As Integer, ByVal Size As Vector2)
        Try
            If Not CompareClass(MyIndex, ClassType.KnightFree) Then Exit Sub

            Dim Position As Vector2 = New Vector2(X, Y)
            Dim pic As Integer = GUIWindow(UIEnum.COMBO).pic
            ' Move actual object to gameWindow
            RenderTexture(Tex_UI(pic).graphic.texture, Position.X, Position.Y, 0, 0, Size.X, Size.Y, Size.X, Size.Y, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            ' Draw title
            DrawUITitle(UIEnum.COMBO, Position, Lang.Custom, Nothing, 4)

            'draw cost
            Dim newValue As Integer = Item(Player(MyIndex).GetEquipmentId(Equipment.Weapon)).amount
            Dim qtd As Integer = newValue
            DrawFonte(GetText(604, Nothing), ColorRGBA(90, 20, 77, 255), Position.X + 25, Position.Y + 131, 0, GameWindow, False, 3, 11, 170, 1)

            'draw combo cache
            For i As Integer = 1 To 3
                ' Cache slot i is drawn at X + 59 + i * 36, so slot 1 starts at X + 95.
                If ComboCache(i).Num > 0 Then
                    DrawSpellIcon(Spell(ComboCache(i).Num).Icon, New Vector2(Position.X + 59 + (i * 36), Position.Y + 67), dfColor, False, 1, Nothing)
                End If
            Next

            For i As Integer = 1 To 18
                If PlayerCombo(i).Num > 0 Then

                    ' Make sure that its not the last pressed spell
                    If i = DragComboSlot Then
                        ' The slot being dragged, if any, is left empty in the grid.
                        Continue For
                    End If

                    ' Get spell icon
                    Dim SpellNum As Integer = PlayerCombo(i).Num

                    ' Check if spellnum is a valid spell
                    If SpellNum > 0 And SpellNum <= 255 Then

                        ' Grid cells sit six per row, 36 pixels apart across and 35 down. Slot 8
                        ' lands in column 1, row 1, at X + 55 and Y + 214.
                        Dim sY As Integer = Position.Y + 179 + ((((i - 1) \ 6) * (3 + 32)))
                        Dim sX As Integer = Position.X + 19 + (((i - 1) Mod 6) * (4 + 32))

                        DrawSpellIcon(Spell(SpellNum).Icon, New Vector2(sX, sY), dfColor, False, 1, Nothing)

                    End If
                End If
            Next i

            ' Check if the mouse is hovering over a spell
            pic = isComboSlot(False)
            ' isComboSlot(False) returns the hovered grid slot, or 0 when none is hovered; the
            ' spell description is drawn 194 pixels left of the window.
            If pic > 0 Then
                DrawSpellDesc(CUShort(PlayerCombo(pic).Num), Position.X - 194, Position.Y + 11, 0, False)
            End If

        Catch ex As Exception
            ' Drawing errors are shown to the user in a message box.
            MsgBox(GetExceptionInfo(ex, "", False).ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Checks grid slots 1 to Slot against the player's level. Any failure, including a Slot
    ''' rejected by NotValid with limit 3, returns False.
    ''' </summary>
    Public Function CanUseCombo(ByVal Slot As Byte) As Boolean
        Try
            ' Note that PLayer() data is guarenteed to be validated every time it's changed, all I need to do is check the slot bounds
            If NotValid(Slot, 3) Then Return False

            ' Check players level in comparison to spell level requirement
            For i As Integer = 1 To Slot
                If Player(MyIndex).GetLevel < Spell(PlayerCombo(i).Num).LevelReq Then Return False
            Next
            Return True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores ComboNum in cache slot Slot only if that number is present somewhere in PlayerCombo 1
    ''' to 18; otherwise the cache stays unchanged. A ComboNum of 0 therefore passes only when some
    ''' grid slot is empty.
    ''' </summary>
    Public Sub SetCombo(ByVal Slot As Byte, ByVal ComboNum As Byte)
        If Slot > UBound(ComboCache) Then
            Exit Sub
        End If
        For i As Integer = 1 To 18
            If ComboNum = PlayerCombo(i).Num Then
                Exit For
            ElseIf i = 18 Then
                Exit Sub
            End If
        Next
        ComboCache(Slot).Num = ComboNum
    End Sub

    ''' <summary>
    ''' Returns the first of slots 1 to 18 whose 32-pixel box, scaled by ScreenZoom and offset from
    ''' the window position, contains the mouse. ToUse True tests the cache row positions and False
    ''' tests the grid.
    ''' </summary>
    Public Function isComboSlot(ByVal ToUse As Boolean) As Integer
        Dim valid As Boolean = True
        Dim pos As Vector2 = New Vector2(0, 0)

        For i As Integer = 1 To 18
            With GUIWindow(UIEnum.COMBO)
                Select Case ToUse
                    Case valid
                        pos.X = CInt(.X + (59 * ScreenZoom) + (i * (36 * ScreenZoom)))
                        pos.Y = CInt(.Y + (67 * ScreenZoom))
                    Case Else
                        pos.X = CInt(.X + (19 * ScreenZoom) + ((4 * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod (3 + 3)))
                        pos.Y = CInt(.Y + (179 * ScreenZoom) + ((3 * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ (3 + 3)))

                End Select
            End With

            If IsTriggerBox(New Vector2(GlobalX, GlobalY), pos, New Vector2(CInt(32 * ScreenZoom), CInt(32 * ScreenZoom)), False) Then
                Return i
            End If
        Next
        ' The function's own return variable is never assigned, so a miss returns 0.
        Return isComboSlot
    End Function

#End Region

#Region "Input"
    ''' <summary>
    ''' Handles 1 and 3 go through the mouse-down path and Handle 2 through the mouse-up path; other
    ''' values are ignored.
    ''' </summary>
    Public Sub Input_Combo(ByVal myButton As Byte, Handle As Byte)
        Dim handled As Boolean
        Select Case Handle
            Case 1, 3
                If Not HandleMouseDownByWindow(UIEnum.COMBO, 50, 0) Then
                    If myButton = 1 Then
                        ' A drag cannot start while a trade, shop, bank or currency menu is open.
                        If InTrade Then Exit Sub
                        If InShop > 0 OrElse InBank Then Exit Sub
                        If CurrencyMenu > 0 Then Exit Sub
                        Dim slot As Byte = CByte(isComboSlot(False))
                        If PlayerCombo(slot).Num > 0 Then
                            DragComboSlot = slot
                        End If

                    ElseIf myButton = 2 Then
                    End If
                End If
            Case 2
                If myButton = 1 Then
                    If Input_CloseButton(UIEnum.COMBO, True) Then Exit Sub
                    Dim slot As Byte = CByte(isComboSlot(True))
                    ' A release over a cache slot during a drag copies the dragged spell into that
                    ' slot and ends the drag.
                    If slot > 0 And DragComboSlot > 0 Then
                        SetCombo(slot, CByte(PlayerCombo(DragComboSlot).Num))
                        DragComboSlot = 0
                    Else
                        ' Otherwise, button indices 1 to 50 are passed to HandleMouseUpByWindow
                        ' until one reports handled, and each result is compared with the window's
                        ' save and cancel buttons.
                        For i As Integer = 1 To 50
                            Select Case HandleMouseUpByWindow(UIEnum.COMBO, i, handled)
                                Case GUIWindow(UIEnum.COMBO).button(1)
                                    ' Attempt to set the spell combo
                                    Send_SaveCombo()
                                    CreateLogMsg(GetText(244, Nothing), getColor.Green)
                                Case GUIWindow(UIEnum.COMBO).button(2)
                                    ' Cancel resets cache slots 1 to 3 to the spells in grid slots
                                    ' 1 to 3.
                                    For p As Integer = 1 To 3
                                        SetCombo(CByte(p), CByte(PlayerCombo(p).Num))
                                    Next
                                    CreateLogMsg("Combo canceled!", getColor.Red)
                            End Select
                            If handled Then Exit For
                        Next

                    End If
                ElseIf myButton = 2 Then
                End If

        End Select
    End Sub
#End Region

End Module
