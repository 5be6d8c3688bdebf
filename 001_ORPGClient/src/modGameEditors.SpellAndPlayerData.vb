' Moves game data between the client and a ByteBuffer. Spell, profession, player profession, cash
' shop, equipment and bank records are each passed field by field through CheckPacket, and one
' SendPacket flag picks the direction, so the call order in each routine is the packet layout.
' Moral records use their own Packet method instead. Client info is written only. A separate
' routine draws the minimap with numbered labels, and two lookups read the shared Item array with
' range checks.
Imports ASFW
Imports SFML.Audio
Imports SFML.Graphics
Imports SFML.System
Imports SFML.Window

Partial Module modGameEditors

    ''' <summary>
    ''' Spell(Num) goes out as 35 named fields, then 14 Int entries and 4 Bool entries, 53
    ''' CheckPacket calls in all. Inserting or moving one shifts every later field for the other
    ''' side.
    ''' </summary>
    Public Sub SpellData(ByRef Buffer As ByteBuffer, ByVal Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Dim i As Integer
        Try

            With Spell(Num)
                ' This runs before any field is handled in either direction, so the three text
                ' fields never reach CheckPacket as Nothing.
                If String.IsNullOrEmpty(.Name) Then .Name = ""
                If String.IsNullOrEmpty(.ESName) Then .ESName = ""
                If String.IsNullOrEmpty(.Desc) Then .Desc = ""

                CheckPacket(Buffer, .AccessReq, SendPacket)
                CheckPacket(Buffer, .AoE, SendPacket)
                CheckPacket(Buffer, .CastAnim, SendPacket)
                CheckPacket(Buffer, .CastTime, SendPacket)
                CheckPacket(Buffer, .CDTime, SendPacket)
                CheckPacket(Buffer, .ClassReq, SendPacket)
                CheckPacket(Buffer, .Dir, SendPacket)
                CheckPacket(Buffer, .Duration, SendPacket)
                CheckPacket(Buffer, .Icon, SendPacket)
                CheckPacket(Buffer, .Interval, SendPacket)
                CheckPacket(Buffer, .IsAoE, SendPacket)
                CheckPacket(Buffer, .LevelReq, SendPacket)
                CheckPacket(Buffer, .Map, SendPacket)
                CheckPacket(Buffer, .MPCost, SendPacket)
                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .ESName, SendPacket)
                CheckPacket(Buffer, .Desc, SendPacket)
                CheckPacket(Buffer, .Range, SendPacket)
                CheckPacket(Buffer, .SpellAnim, SendPacket)
                CheckPacket(Buffer, .StunDuration, SendPacket)
                CheckPacket(Buffer, .Type, SendPacket)
                CheckPacket(Buffer, .Vital, SendPacket)
                CheckPacket(Buffer, .X, SendPacket)
                CheckPacket(Buffer, .Y, SendPacket)
                CheckPacket(Buffer, .BuffType, SendPacket)
                CheckPacket(Buffer, .Frame, SendPacket)
                CheckPacket(Buffer, .NextRank, SendPacket)
                CheckPacket(Buffer, .NextUses, SendPacket)
                CheckPacket(Buffer, .MaxMob, SendPacket)
                CheckPacket(Buffer, .Stat, SendPacket)
                CheckPacket(Buffer, .Cases, SendPacket)
                CheckPacket(Buffer, .ElementBased, SendPacket)
                CheckPacket(Buffer, .ClassBasic, SendPacket)
                CheckPacket(Buffer, .CastWalking, SendPacket)
                CheckPacket(Buffer, .HPCost, SendPacket)

                For i = 0 To 13
                    CheckPacket(Buffer, .Int(i), SendPacket)
                Next

                For i = 0 To 3
                    CheckPacket(Buffer, .Bool(i), SendPacket)
                Next

            End With

        Catch ex As Exception
            ' The error is logged and not rethrown, so the caller cannot tell a partial pass from
            ' a full one.
            GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MaxLevel and Icon sit inside the rank loop, so each is handled three times per upgrade. Each
    ''' of the six professions therefore costs 1 + 10 × 3 × 5 = 151 calls, 906 in total, and the
    ''' other side must expect that repetition.
    ''' </summary>
    Public Sub ProfessionData(ByRef Buffer As ByteBuffer, Optional ByVal SendPacket As Boolean = False)
        Dim i As Integer, x As Integer, n As Integer
        Try

            For i = 0 To 5
                With Profession(i)
                    CheckPacket(Buffer, .Icon, SendPacket)
                    For x = 0 To 9
                        For n = 0 To 2
                            If String.IsNullOrEmpty(.Upgrade(x).name(n)) Then .Upgrade(x).name(n) = ""
                            If String.IsNullOrEmpty(.Upgrade(x).desc(n)) Then .Upgrade(x).desc(n) = ""
                            If String.IsNullOrEmpty(.Upgrade(x).bonus(n)) Then .Upgrade(x).bonus(n) = ""
                            CheckPacket(Buffer, .Upgrade(x).name(n), SendPacket)
                            CheckPacket(Buffer, .Upgrade(x).desc(n), SendPacket)
                            CheckPacket(Buffer, .Upgrade(x).bonus(n), SendPacket)
                            CheckPacket(Buffer, .Upgrade(x).MaxLevel, SendPacket)
                            CheckPacket(Buffer, .Upgrade(x).Icon, SendPacket)
                        Next
                    Next
                End With
            Next


        Catch _ex As Exception
            GetExceptionInfo(_ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' There are six entries, each with level, exp, points and times, then 10 upgrade values, which
    ''' makes 14 calls per entry. Unlike most routines here, sendPacket has no default.
    ''' </summary>
    Public Sub PlayerProfessionData(ByRef Buffer As ByteBuffer, ByVal sendPacket As Boolean)
        Dim x As Integer, i As Integer
        Try
            For x = 0 To 5
                With PlayerProfession(x)
                    CheckPacket(Buffer, .level, sendPacket)
                    CheckPacket(Buffer, .exp, sendPacket)
                    CheckPacket(Buffer, .points, sendPacket)
                    CheckPacket(Buffer, .times, sendPacket)
                    For i = 0 To 9
                        CheckPacket(Buffer, .upgrade(i), sendPacket)
                    Next
                End With
            Next

        Catch _ex As Exception
            GetExceptionInfo(_ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' This is write-only, in this order: a language byte, the product version string, GameVersion
    ''' as an unsigned short, and a literal zero byte. If the language value does not fit in a byte,
    ''' Convert.ToByte throws before anything is written and the Catch takes it.
    ''' </summary>
    Public Sub ClientInfoData(ByRef Buffer As ByteBuffer)
        Try
            Call Buffer.WriteByte(Convert.ToByte(modLanguage.GetClientLanguage))
            Call Buffer.WriteString(Application.ProductVersion)
            Call Buffer.WriteUShort(modTemp.GameVersion)
            Call Buffer.WriteByte(0)
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The minimap texture is drawn in GameWindow, positioned by half its size, and each rX by rY
    ''' cell of the full texture gets a number spaced at rX / 2 and rY / 2.
    ''' </summary>
    Sub drawAdminWorldMap()
        Dim numByRow As Integer = 8
        Try


            Dim rX As Integer, rY As Integer, ix As Integer, iy As Integer, w As Integer, X As Integer, Y As Integer

            rX = 160
            rY = 128

            X = 1
            Y = 1
            Dim MiniMap As Integer = GetMiniMap()
            ' A result of 0 ends the routine before Tex_UI is indexed.
            If MiniMap = 0 Then Exit Sub
            w = Tex_UI(MiniMap).graphic.texture.Size.X
            iy = Tex_UI(MiniMap).graphic.texture.Size.Y

            modGraphics.getTextureScreenPosition(ScreenPosition.Center, X, Y, New Vector2u(w / 2, iy / 2))
            RenderTexture(Tex_UI(MiniMap).graphic.texture, X, Y, 0, 0, w / 2, iy / 2, w, iy, modColor.dfColor, GameWindow)

            ' The label count is w / rX columns times iy / rY rows. VB evaluates a For end value
            ' once, so reusing iy as a coordinate inside the loop leaves the count unchanged. For
            ' a 640 by 512 texture that gives 16 labels, and label 6 gets row 5 \ 4 = 1 and column
            ' 5 Mod 4 = 1, so it sits 80 right of X and 64 below Y.
            For i = 1 To w / rX * (iy / rY)
                ix = Y + (rY / 2 * ((i - 1) \ (w / rX)))
                iy = X + (rX / 2 * ((i - 1) Mod (w / rX)))
                DrawFonte(i, dfColor, iy, ix, 0, modGlobals.GameWindow)
            Next


        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub


    Public Sub ClearCard(ByVal cardnum As UShort)

        Card(cardnum) = Nothing
        Card(cardnum) = Nothing
        Card(cardnum).Offset = New Vector2(0, 0)

    End Sub

    ''' <summary>
    ''' When sending, n becomes the number of slots before the first slot whose Item is Nothing, and slots 1 to n
    ''' are written, so if slot 4 is the first empty one, slots 1 to 3 go out. If none of 1 to 100
    ''' is empty, n is 100 and all slots are written. When not sending, n starts at 0 before
    ''' CheckPacket handles it.
    ''' </summary>
    Public Sub CashShopData(ByRef buffer As ByteBuffer, ByVal cashshopnum As Integer, ByVal SendPacket As Boolean)
        Dim i As Integer, n As Integer
        ' The count goes ahead of the slots, so the other side knows how many Item, Value and
        ' Price triples follow. Slots past n are never touched, and there is no Try, so a bad
        ' index raises to the caller.
        With CashShop(cashshopnum)
            If String.IsNullOrEmpty(.Name) Then .Name = ""
            CheckPacket(buffer, .Name, SendPacket)
            CheckPacket(buffer, .Icon, SendPacket)
            If SendPacket = True Then
                n = 100
                For i = 1 To 100
                    If CashShop(cashshopnum).Slot(i).Item = Nothing Then
                        n = i - 1
                        Exit For
                    End If
                Next
            End If
            CheckPacket(buffer, n, SendPacket)
            For i = 1 To n
                CheckPacket(buffer, .Slot(i).Item, SendPacket)
                CheckPacket(buffer, .Slot(i).Value, SendPacket)
                CheckPacket(buffer, .Slot(i).Price, SendPacket)
            Next
        End With
    End Sub

    ''' <summary>
    ''' One equipment slot always carries id, value and enhancement count. Six upgrade values are
    ''' added only when the item with that id is upgradable.
    ''' </summary>
    Public Sub PlayerEquipData(ByRef buffer As ByteBuffer, playerIndex As UShort, eqSlot As Equipment, Optional ByVal SendPacket As Boolean = False)
        Dim i As Integer

        Try

            With Player(playerIndex).equipment.normal(eqSlot)
                CheckPacket(buffer, .id, SendPacket)
                CheckPacket(buffer, .value, SendPacket)
                CheckPacket(buffer, .enhancement.count, SendPacket)
                ' The check runs after .id has passed through CheckPacket, so both directions base
                ' the decision on the same id.
                If Item(.id).Int(ItemInt.Upgradable) > 0 Then
                    For i = 0 To 5
                        CheckPacket(buffer, .enhancement.upgrade(i), SendPacket)
                    Next
                Else
                    ' ReDim without Preserve replaces the array with six default elements, so a
                    ' non-upgradable item keeps no earlier upgrade values.
                    ReDim .enhancement.upgrade(5)
                End If

            End With

        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' This has the same shape as the equipment slot. It handles num, value and slot, then six stat
    ''' values only for upgradable items, with the check made after num is handled.
    ''' </summary>
    Public Sub PlayerBankData(ByRef Buffer As ByteBuffer, bankSlot As UShort, ByVal SendPacket As Boolean)
        Dim i As Integer
        Try
            With PlayerBank.Item(bankSlot)
                CheckPacket(Buffer, .num, SendPacket)
                CheckPacket(Buffer, .value, SendPacket)
                CheckPacket(Buffer, .slot, SendPacket)
                If Item(.num).Int(ItemInt.Upgradable) > 0 Then
                    ' Preserve keeps existing values while making sure indices 0 to 5 exist. For
                    ' non-upgradable items the array stays as it was.
                    ReDim Preserve .stat(5)
                    For i = 0 To 5
                        CheckPacket(Buffer, .stat(i), SendPacket)
                    Next
                End If
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

    Public Sub MoralData(ByRef Buffer As ByteBuffer, playerIndex As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            ' The whole record is handled by its own Packet method, with the buffer and direction
            ' passed through.
            With Moral(playerIndex)
                Call .Packet(Buffer, SendPacket)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, False)
        End Try
    End Sub

    Public Function GetItemInt(itemId As UShort, Value As MyItemInt) As Integer
        Try
            ' An id of 0 or above 2000, or a Value outside 0 to 20, returns 0 before Item is
            ' indexed. For example, itemId 2001 gives 0. Exceptions also give 0, so 0 doubles as
            ' the not-found result.
            If (itemId = 0 Or itemId > 2000) OrElse (Value < 0 Or Value > 20) Then Return 0
            Return Item(itemId).Int(Value)
        Catch ex As Exception
            GetExceptionInfo(ex, False)
            Return 0
        End Try
    End Function


    Public Function GetItem(Index As Integer) As ItemRec
        Try
            ' Index 0 or above 2000 returns Nothing before Item is read. Exceptions are logged and
            ' also return Nothing.
            If Index = 0 Or Index > 2000 Then Return Nothing
            GetItem = Nothing

            With Item(Index)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, False)
            Return Nothing
        End Try
    End Function

End Module
