' Draws a preview of the selected puzzle into the editor's render target, turns two client flags
' into display words, and moves item, gift-box and newspaper records through a ByteBuffer.
' CheckPacket is the shared primitive. It checks the runtime type of a boxed value, then either
' writes it or replaces it with a value read from the buffer. Because of this, ItemData and
' RandomItemData each list their fields once for both sending and receiving. Both ends must walk
' the fields in the same order and with the same counts, or every later field is misread.
' NewspaperData only reads.
Option Explicit On

Partial Module modGameEditors

#Region "Globals"
#End Region

#Region "Puzzle Editor"

    Public Sub DrawEditor_PuzzleBox()
        ' The texture index is fixed at 2. The range check only stops drawing when the Misc
        ' texture set has fewer entries, and then the box is still cleared and presented.
        Dim PuzzleImg As Integer = 2
        Dim x As Integer, y As Integer
        Dim Cubfont As Char

        If PuzzleImg <= 0 Or PuzzleImg > GraphicFiles(MyTexture.Misc).Max Then
            'Clear Puzzle Img
            EditorPuzzle_Box.Clear(getColor.Black)
            EditorPuzzle_Box.Display()
            Exit Sub
        End If

        'Clear Puzzle Img
        EditorPuzzle_Box.Clear(getColor.Black)

        'draw background
        Dim bgsize = New Vector2(Tex_UI(171).graphic.texture.Size.X, Tex_UI(171).graphic.texture.Size.Y)
        ' The background is drawn unscaled at the origin, using the texture's own size for both
        ' source and destination.
        RenderTexture(Tex_UI(171).graphic.texture, 0, 0, 0, 0, bgsize.X, bgsize.Y, bgsize.X, bgsize.Y, dfColor, EditorPuzzle_Box, 0, False, False, 0, False, Flip.Normal)

        'Loop of cubs
        With Puzzle(PuzzleIndex)
            ' Cells are 1-based and drawn at (x*32, y*32), so row 0 and column 0 stay empty as a
            ' margin. The source offset .Image*32 picks a frame from a horizontal strip: Image 3
            ' reads pixels 96 to 127.
            For x = 1 To .Size.X
                For y = 1 To .Size.Y
                    With .Cube(x, y)
                        RenderTexture(Tex_Misc(PuzzleImg), x * 32, y * 32, .Image * 32, 0, 32, 32, 32, 32, dfColor, EditorPuzzle_Box, 0, False, False, 0, False, Flip.Normal)
                        ' Block takes precedence over Move, so a cell with both flags shows only
                        ' the red "B" overlay. Both overlays are half-transparent (alpha 125).
                        If .Block Then
                            RenderTexture(Tex_White, x * 32, y * 32, 0, 0, 32, 32, 32, 32, ColorRGBA(200, 0, 0, 125), EditorPuzzle_Box, 0, False, False, 0, False, Flip.Normal)
                            DrawFonte("B", getColor.Red, (x * 32) + 12, (y * 32) + 6, 0, EditorPuzzle_Box, False, 1, 0, 0, 1.0F)
                        ElseIf .Move Then
                            RenderTexture(Tex_White, x * 32, y * 32, 0, 0, 32, 32, 32, 32, ColorRGBA(0, 0, 200, 125), EditorPuzzle_Box, 0, False, False, 0, False, Flip.Normal)
                            DrawFonte("M", getColor.Blue, (x * 32) + 11, (y * 32) + 6, 0, EditorPuzzle_Box, False, 1, 0, 0, 1.0F)
                        End If
                        'switch
                        If .Switch <> 0 Then
                            ' Switch numbers map to capital letters (1 gives "A", 2 gives "B"),
                            ' drawn in the lower-left of the cell.
                            Cubfont = Chr(64 + .Switch)
                            DrawFonte(Cubfont, getColor.Yellow, (x * 32) + 3, (y * 32) + 16, 0, EditorPuzzle_Box, False, 1, 0, 0, 1.0F)
                        End If
                        'key
                        If .Key Then
                        End If
                    End With
                Next
            Next

            'Switch
            With Puzzle(PuzzleIndex)
                ' The switch preview appears only when both coordinates are positive. It sits one
                ' empty row below the grid: with Size.Y = 5 the icon is at y = 224 and the label
                ' at y = 252.
                If .SwitchPos.X > 0 And .SwitchPos.Y > 0 Then
                    RenderTexture(Tex_Misc(PuzzleImg), 1 * 32, ((.Size.Y + 2) * 32), .SwitchImage * 32, 0, 32, 32, 32, 32, dfColor, EditorPuzzle_Box, 0, False, False, 0, False, Flip.Normal)
                    Dim txt = "X:" & .SwitchPos.X & " Y:" & .SwitchPos.Y
                    DrawFonte(txt, dfColor, AlignCenter(txt, 47, 1), ((.Size.Y + 2) * 32) + 28, 0, EditorPuzzle_Box, False, 1, 0, 0, 1.0F)
                End If
            End With
        End With

        ' Both exit paths clear and then call Display, so the box is always presented after each
        ' call.
        EditorPuzzle_Box.Display()

    End Sub

#End Region

#Region "Word"

    ''' <summary>
    ''' True matches currentCase and gives "Day". False falls to Case Else and gives "Night".
    ''' </summary>
    Public Function GetDayName(ByVal myDay As Boolean) As String
        Dim result As String = "", currentCase As Boolean = True

        Select Case myDay
            Case currentCase
                result = "Day"
            Case Else
                result = "Night"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Returns "Player" when the party has no members. Otherwise it returns "Leader" or "Member"
    ''' depending on whether Party.Leader equals MyIndex.
    ''' </summary>
    Public Function GetPlayerPartyLeaderName() As String
        Dim result As String = ""
        If Not Party.MemberCount > 0 Then
            result = "Player"
        Else
            result = If(Party.Leader = MyIndex, "Leader", "Member")
        End If
        Return result
    End Function

#End Region

#Region "Item Editor"

    ''' <summary>
    ''' Dispatch compares the runtime type name, so _value must not be Nothing; calling GetType on
    ''' it would throw. A value of any type not listed matches nothing and is neither written nor
    ''' read, so that field silently drops out on both ends.
    ''' </summary>
    Public Sub CheckPacket(ByRef _buffer As ByteBuffer, ByRef _value As Object, Optional ByVal _send As Boolean = False)
        Dim value As String = Trim(_value.GetType.Name)
        If value = GetType(Byte()).Name Then
            If _send Then
                _buffer.WriteBytes(_value)
            Else
                ' No length is written for a byte array. The read length comes from the buffer's
                ' Count minus 8.
                _value = _buffer.ReadBytes(_buffer.Count - 8, True)
            End If
            Exit Sub
        End If

        ' "Byte" and "Byte[]" are distinct type names, so a single byte never falls into the array
        ' branch above.
        If value = GetType(Byte).Name Then
            If _send Then
                _buffer.WriteByte(_value)
            Else
                _value = _buffer.ReadByte(True)
            End If
            Exit Sub
        End If

        ' Runtime names encode width (Int64, Int32, Int16 and their unsigned forms), so Long,
        ' Integer and Short each reach their own Write/Read pair.
        If value = GetType(Long).Name Then
            If _send Then
                _buffer.WriteLong(_value)
            Else
                _value = _buffer.ReadLong(True)

            End If
            Exit Sub
        End If

        If value = GetType(ULong).Name Then
            If _send Then
                _buffer.WriteULong(_value)
            Else
                _value = _buffer.ReadULong(True)

            End If
            Exit Sub
        End If

        If value = GetType(Integer).Name Then
            If _send Then
                _buffer.WriteInteger(_value)
            Else
                _value = _buffer.ReadInteger(True)
            End If
            Exit Sub
        End If

        If value = GetType(UInteger).Name Then
            If _send Then
                _buffer.WriteUInteger(_value)
            Else
                _value = _buffer.ReadUInteger(True)
            End If
            Exit Sub
        End If

        If value = GetType(String).Name Then
            If _send Then
                _buffer.WriteString(_value)
            Else
                _value = _buffer.ReadString(True)
            End If
            Exit Sub
        End If

        If value = GetType(Boolean).Name Then
            If _send Then
                _buffer.WriteBoolean(_value)
            Else
                _value = _buffer.ReadBoolean(True)
            End If
            Exit Sub
        End If

        If value = GetType(Short).Name Then
            If _send Then
                _buffer.WriteShort(_value)
            Else
                _value = _buffer.ReadShort(True)
            End If
            Exit Sub
        End If

        If value = GetType(UShort).Name Then
            If _send Then
                _buffer.WriteUShort(_value)
            Else
                _value = _buffer.ReadUShort(True)
            End If
            Exit Sub
        End If

        ' A Vector2 value is matched by its structure name and uses the buffer's own Vector2 read
        ' and write.
        If value = GetType(Vector2).Name Then
            If _send Then
                _buffer.WriteVector2(_value)
            Else
                _value = _buffer.ReadVector2(True)
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Handles gift-box slots 0 to 10 (eleven in all). value and luck are present only for slots
    ''' whose num is above zero. On receive, num is read before it is tested, so both ends make the
    ''' same choice. For an empty slot the stream holds only num, and the slot's old value and luck
    ''' stay untouched.
    ''' </summary>
    Public Sub RandomItemData(ByRef buffer As ByteBuffer, ByVal giftboxId As UShort, SendPacket As Boolean)
        With RandomItem(giftboxId)
            ' A missing name becomes "" so CheckPacket can still find its type and write an empty
            ' string.
            If String.IsNullOrEmpty(.name) Then .name = ""

            CheckPacket(buffer, .name, SendPacket)
            CheckPacket(buffer, .classBased, SendPacket)

            For i = 0 To 10
                CheckPacket(buffer, RandomItem(giftboxId).item(i).num, SendPacket)
                If RandomItem(giftboxId).item(i).num > 0 Then
                    CheckPacket(buffer, RandomItem(giftboxId).item(i).value, SendPacket)
                    CheckPacket(buffer, RandomItem(giftboxId).item(i).luck, SendPacket)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' The same call serves send and receive, so each field's position here is the wire format.
    ''' Inserting, removing or reordering a call changes the protocol for both ends.
    ''' </summary>
    Public Sub ItemData(ByRef buffer As ByteBuffer, ByVal itemId As UShort, Optional ByVal _send As Boolean = False)
        With Item(itemId)
            If String.IsNullOrEmpty(.Name) Then .Name = ""

            CheckPacket(buffer, .Name, _send)

            For i = 0 To Stats.Stat_Count - 1
                CheckPacket(buffer, .Add_Stat(i), _send)
            Next

            CheckPacket(buffer, .Animation, _send)
            CheckPacket(buffer, .BindType, _send)

            ' VitalMode holds three modes: HP, MP and EXP.
            For i = 0 To 2
                CheckPacket(buffer, .VitalMode(i), _send)
            Next

            ' Class requirements start at index 1 and cover ClassType.Count - 1 entries; index 0
            ' is never transferred.
            For i = 1 To ClassType.Count - 1
                CheckPacket(buffer, .ClassReq(i), _send)
            Next

            CheckPacket(buffer, .Data1, _send)
            CheckPacket(buffer, .Data2, _send)
            CheckPacket(buffer, .Tool, _send)
            CheckPacket(buffer, .LevelReq, _send)
            CheckPacket(buffer, .AccessReq, _send)
            CheckPacket(buffer, .Paperdoll.sprite, _send)
            ' Ensures the offset has a value before CheckPacket inspects its type.
            If IsNothing(.Paperdoll.Offset) Then .Paperdoll.Offset = New Vector2(0, 0)
            CheckPacket(buffer, .Paperdoll.Offset, _send)
            CheckPacket(buffer, .Pic, _send)
            CheckPacket(buffer, .price, _send)
            CheckPacket(buffer, .specialPrice, _send)
            CheckPacket(buffer, .Rarity, _send)
            CheckPacket(buffer, .Speed, _send)

            For i = 0 To Stats.Stat_Count - 1
                CheckPacket(buffer, .Stat_Req(i), _send)
            Next

            CheckPacket(buffer, .Type, _send)

            If String.IsNullOrEmpty(.Desc) Then .Desc = ""
            CheckPacket(buffer, .Desc, _send)

            CheckPacket(buffer, .Stackable, _send)
            CheckPacket(buffer, .Overol, _send)
            CheckPacket(buffer, .paperWidth, _send)
            CheckPacket(buffer, .ProjecTil, _send)
            CheckPacket(buffer, .MType, _send)
            CheckPacket(buffer, .HPBonus, _send)
            CheckPacket(buffer, .MPBonus, _send)
            CheckPacket(buffer, .WarpMap, _send)
            CheckPacket(buffer, .WarpX, _send)
            CheckPacket(buffer, .WarpY, _send)
            CheckPacket(buffer, .isHair, _send)
            CheckPacket(buffer, .amount, _send)


            CheckPacket(buffer, .recipe, _send)

            ' Transfers 21 integers and 2 booleans. The enum-based loops below run to GetEnumMax
            ' inclusive, so each moves max+1 entries.
            For i = 0 To 20
                CheckPacket(buffer, .Int(i), _send)
            Next

            For i = 0 To 1
                CheckPacket(buffer, .Bool(i), _send)
            Next

            For i = 0 To GetEnumMax(Of MyItemUInt16)()
                CheckPacket(buffer, .UInt16(i), _send)
            Next

            For i = 0 To GetEnumMax(Of ItemString)()
                ' Null strings become "" for the same reason as the name: CheckPacket needs a
                ' value to read the type from.
                If IsNothing(.stringList(i)) Then .stringList(i) = ""
                CheckPacket(buffer, .stringList(i), _send)
            Next

            For i = 0 To GetEnumMax(Of _ItemExtraStat)()
                CheckPacket(buffer, .extraStat(i), _send)
            Next

            ' Elements 1 to 4 are interleaved with their chances: element, chance, element,
            ' chance.
            For i = 1 To 4
                CheckPacket(buffer, .Element(i), _send)
                CheckPacket(buffer, .ElementChance(i), _send)
            Next

            ' The attribute and consumable parts serialize themselves with the same direction
            ' flag, at fixed positions in this sequence.
            .attribute.Packet(buffer, _send)

            CheckPacket(buffer, .revision, _send)
            CheckPacket(buffer, .scriptnum, _send)


            .consumable.Packet(buffer, _send)

            ' Runs after both sending and receiving, so the cached color always follows the first
            ' entry of stringList.
            Item(itemId).temp.color = ConvStringToRGBA(Item(itemId).stringList(0))
        End With
    End Sub


#End Region

#Region "Newspaper Editor"
    ''' <summary>
    ''' Read-only, in a fixed order that must match the sender. If an exception is raised, it is
    ''' passed to GetExceptionInfo, and fields read before the failure keep their new values.
    ''' </summary>
    Public Sub NewspaperData(ByRef Buffer As ByteBuffer)
        Try
            With Newspaper
                Dim s As String
                .Message = Buffer.ReadString(True)
                .Url = Buffer.ReadString(True)
                s = Buffer.ReadString(True)

                ' The cover texture is dropped only when its URL changes, so an unchanged cover
                ' keeps its loaded texture.
                If s <> .Cover.Url Then
                    .Cover.Url = s
                    .Cover.Texture = Nothing
                End If

                .EventUrl = Buffer.ReadString(True)
                .Title = Buffer.ReadString(True)

                .ServerDay = Buffer.ReadByte(True)
                .ServerMonth = Buffer.ReadByte(True)

                .PollName = Buffer.ReadString(True)

                ' Reads exactly four poll options.
                For i = 0 To 3
                    .Poll(i) = Buffer.ReadString(True)
                Next
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

#End Region

End Module
