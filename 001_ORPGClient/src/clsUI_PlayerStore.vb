''' <summary>
''' Shows and fills the five-slot player store window and maps mouse positions onto its slots. Open
''' loads the window's UI texture, clears the list and shows the window. Update copies a vendor's
''' listing, title and timer into the shared PlayerStore state, and Close hides the window and
''' clears the list. Hover and IconPosition both lay slots out in one column from the fixed Left/Top
''' origin: Hover in screen space scaled by ScreenZoom, IconPosition in unscaled coordinates.
''' </summary>
Public Class clsUI_PlayerStore
    Public Sub Open(ByVal listSize As Byte)
        Tex_UI(107).[default] = True
        loadUITexture(107)
        ClearPlayerStore(listSize)
        GUIAction(UIEnum.PLAYERSTORE, False, False)
    End Sub

    Public Sub Update(ByVal Vendor As UShort, Title As String, Timer As Integer, data() As PlayerStoreItemListRec)
        ' Exactly five entries are copied, so data must hold at least indices 0 to 4.
        For i As Integer = 0 To 4
            PlayerStore.List(i).item.Set(data(i).item.id, data(i).item.value, data(i).item.enhancement.count, data(i).item.enhancement.upgrade)
            PlayerStore.List(i).price = data(i).price
        Next
        Player(Vendor).Temp.store.Title = Title
        PlayerStore.Vendor = Vendor
        PlayerStore.Timer = Timer
    End Sub

    Public Sub Close(Optional ByVal isVendor As Boolean = False)
        GUIAction(UIEnum.PLAYERSTORE, isVendor, False)
        ClearPlayerStore(4)
    End Sub

    Private Const Left As Byte = 24
    Private Const Top As Byte = 179

    Private Const OffsetX As Byte = 4
    Private Const OffsetY As Byte = 17

    Private Const Columns As Byte = 1

    Public Function Hover(ByVal X As Integer, ByVal Y As Integer) As Byte
        For i As Byte = 0 To 4
            ' Empty slots are skipped and can never be hovered.
            If NotValid(PlayerStore.List(i).item.id, 2000) Then Continue For

            Dim x2 As Integer
            Dim y2 As Integer
            With GUIWindow(UIEnum.PLAYERSTORE)
                ' With Columns = 1 the Mod term is always 0 and the row is i - 1; at zoom 1 each
                ' row steps 17 + 32 = 49 pixels, so i = 2 sits at .Y + 179 + 49.
                x2 = CInt(.X + (Left * ScreenZoom) + ((OffsetX * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) Mod Columns))
                y2 = CInt(.Y + (Top * ScreenZoom) + ((OffsetY * ScreenZoom) + (32 * ScreenZoom)) * ((i - 1) \ Columns))
            End With
            ' Returns a 1-based slot so that 0 can mean no slot is under the cursor.
            If IsTriggerBox(New Vector2(X, Y), New Vector2(x2, y2), New Vector2(32 * ScreenZoom, 32 * ScreenZoom)) Then Return i + 1
        Next
        Return 0
    End Function

    Public Function IconPosition(ByVal Slot As Byte, Pos As Vector2) As Vector2
        ' Slot is 1-based: slot 3 lands at Pos.x + 24 and Pos.y + 179 + 98.
        Return New Vector2(Pos.x + Left + 36 * ((Slot - 1) Mod Columns),
                           Pos.y + Top + 49 * ((Slot - 1) \ Columns))
    End Function

End Class
