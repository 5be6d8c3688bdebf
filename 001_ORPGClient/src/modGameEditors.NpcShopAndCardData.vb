Option Strict Off
Option Explicit On

Partial Module modGameEditors

    Public Sub NpcData(ByRef Buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            Dim d As Integer, c As Integer, i As Integer, intIndex As Integer, vecIndex As Integer, questIndex As Integer
            With Npc(Num)
                If String.IsNullOrEmpty(.AttackSound) Then .AttackSound = ""
                If String.IsNullOrEmpty(.AttackSay) Then .AttackSay = ""
                CheckPacket(Buffer, .AttackSay, SendPacket)
                CheckPacket(Buffer, .behaviour, SendPacket)
                ' Sixteen drop slots, 1 to 16, each giving chance, item and value in that order,
                ' so this loop covers 48 values before category is reached.
                For d = 1 To 16
                    CheckPacket(Buffer, .DropChance(d), SendPacket)
                    CheckPacket(Buffer, .DropItem(d), SendPacket)
                    CheckPacket(Buffer, .DropItemValue(d), SendPacket)
                Next d
                CheckPacket(Buffer, .category, SendPacket)
                CheckPacket(Buffer, .name, SendPacket)
                CheckPacket(Buffer, .Range, SendPacket)

                CheckPacket(Buffer, .RequireVar, SendPacket)

                CheckPacket(Buffer, .AttackSound, SendPacket)
                CheckPacket(Buffer, .Light, SendPacket)

                CheckPacket(Buffer, .CardDrop, SendPacket)
                CheckPacket(Buffer, .cardId, SendPacket)

                For c = 1 To 10
                    CheckPacket(Buffer, .Spell(c), SendPacket)
                Next c

                For i = 1 To 4
                    CheckPacket(Buffer, .element(i), SendPacket)
                Next i

                ' bool runs 1 to 28 here and int runs 1 to 23 below, so index 0 of either array is
                ' never part of the sequence.
                For d = 1 To 28
                    CheckPacket(Buffer, .bool(d), SendPacket)
                Next d

                For intIndex = 1 To 23
                    CheckPacket(Buffer, .int(intIndex), SendPacket)
                Next

                ' Only vec(0) is included, even though it sits in a loop.
                For vecIndex = 0 To 0
                    CheckPacket(Buffer, .vec(vecIndex), SendPacket)
                Next

                ' Six quest slots, 0 to 5, all included whether empty or not.
                For questIndex = 0 To 5
                    CheckPacket(Buffer, .QuestList(questIndex), SendPacket)
                Next questIndex

                ' The script entries are included only when bool(9) is True, so the length of the
                ' sequence depends on a flag handled earlier in the same sequence. Example: with
                ' bool(9) False, the six entries of four values each, 24 values, are skipped and
                ' weakthan follows quest slot 5 directly.
                If .bool(9) Then
                    Dim p As Integer
                    For p = 0 To 5
                        CheckPacket(Buffer, .ScriptList(p).Num, SendPacket)
                        CheckPacket(Buffer, .ScriptList(p).Interval, SendPacket)
                        ' For a String, "= Nothing" is also True for "", so both null and empty
                        ' become "" before the call.
                        If .ScriptList(p).Variable = Nothing Then .ScriptList(p).Variable = ""
                        CheckPacket(Buffer, .ScriptList(p).Variable, SendPacket)
                        CheckPacket(Buffer, .ScriptList(p).frame, SendPacket)
                    Next p
                End If

                ' Only weakthan(0) is included, type before value.
                For i = 0 To 0
                    CheckPacket(Buffer, .weakthan(i).type, SendPacket)
                    CheckPacket(Buffer, .weakthan(i).value, SendPacket)
                Next i

                If IsNothing(.offset) Then .offset = New Vector2(0, 0)

                CheckPacket(Buffer, .offset, SendPacket)
                CheckPacket(Buffer, .requirement.npcId, SendPacket)
                CheckPacket(Buffer, .lockDirectional, SendPacket)
                CheckPacket(Buffer, .canAvoidDebuff, SendPacket)
                CheckPacket(Buffer, .location.mapId, SendPacket)
            End With
        Catch ex As Exception
            ' Any exception is handed to GetExceptionInfo and the method returns, so fields after
            ' the failing call are not processed for this record.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as NpcData for Shop(Num): six header fields, then 36 trade slots of five values
    ''' each, 180 values in all.
    ''' </summary>
    Public Sub ShopData(ByRef Buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            Dim i As Integer
            With Shop(Num)
                If .Name = Nothing Then .Name = ""
                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .BuyRate, SendPacket)
                CheckPacket(Buffer, .PriceItem, SendPacket)
                CheckPacket(Buffer, .Order, SendPacket)
                CheckPacket(Buffer, .Type, SendPacket)
                CheckPacket(Buffer, .Pic, SendPacket)

                ' Each slot passes CostItem, CostValue, Item, ItemValue and RequiredVar in that
                ' order, so both sides must agree on it.
                For i = 1 To 36
                    CheckPacket(Buffer, .TradeItem(i).CostItem, SendPacket)
                    CheckPacket(Buffer, .TradeItem(i).CostValue, SendPacket)
                    CheckPacket(Buffer, .TradeItem(i).Item, SendPacket)
                    CheckPacket(Buffer, .TradeItem(i).ItemValue, SendPacket)
                    CheckPacket(Buffer, .TradeItem(i).RequiredVar, SendPacket)
                Next i
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub CardData(ByRef Buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            With Card(Num)
                If .Name Is Nothing OrElse .Name = "" Then .Name = ""
                ' An empty or null description becomes "Vacio." rather than "", so Desc is never
                ' passed on empty, while Name is.
                If .Desc Is Nothing OrElse .Desc = "" Then .Desc = "Vacio."
                If IsNothing(.Offset) Then .Offset = New Vector2(0, 0)

                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .Desc, SendPacket)
                CheckPacket(Buffer, .Num, SendPacket)
                CheckPacket(Buffer, .Sprite, SendPacket)
                CheckPacket(Buffer, .Card, SendPacket)
                CheckPacket(Buffer, .Offset, SendPacket)
                CheckPacket(Buffer, .Icon, SendPacket)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Num is a UShort here, unlike the Integer index of the other methods.
    ''' </summary>
    Public Sub ProjectileData(ByRef Buffer As ByteBuffer, Num As UShort, Optional ByVal SendPacket As Boolean = False)
        Try
            Dim i As Integer
            With Projectil(Num)
                If String.IsNullOrEmpty(Projectil(Num).Name) Then Projectil(Num).Name = ""
                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .Damage, SendPacket)
                CheckPacket(Buffer, .Pic, SendPacket)
                CheckPacket(Buffer, .Range, SendPacket)
                CheckPacket(Buffer, .Speed, SendPacket)
                CheckPacket(Buffer, .Animation, SendPacket)
                CheckPacket(Buffer, .Light, SendPacket)
                ' Int runs 0 to 4, five values with index 0 included.
                For i = 0 To 4
                    CheckPacket(Buffer, .Int(i), SendPacket)
                Next i
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub CraftingData(ByRef Buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Try
            Dim i As Long
            With Crafting(Num)
                If String.IsNullOrEmpty(.Name) Then .Name = ""
                If String.IsNullOrEmpty(.Desc) Then .Desc = ""
                CheckPacket(Buffer, .Name, SendPacket)
                CheckPacket(Buffer, .Desc, SendPacket)
                ' Three requirement pairs, item then value, followed by the reward item and its
                ' value.
                For i = 1 To 3
                    CheckPacket(Buffer, .ItemReq(i), SendPacket)
                    CheckPacket(Buffer, .ItemVal(i), SendPacket)
                Next
                CheckPacket(Buffer, .Reward, SendPacket)
                CheckPacket(Buffer, .RewardVal, SendPacket)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the methods above, this one has no Try block, so an exception here reaches the
    ''' caller.
    ''' </summary>
    Public Sub PuzzleData(ByRef Buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Dim x As Integer, y As Integer
        With Puzzle(Num)
            Dim temp As Vector2 = .Size
            CheckPacket(Buffer, .Name, SendPacket)
            CheckPacket(Buffer, .Map, SendPacket)
            CheckPacket(Buffer, .Point, SendPacket)
            ' Size is handled before the cells because the cell loops below read .Size.x and
            ' .Size.y to decide how many cells follow.
            CheckPacket(Buffer, .Size, SendPacket)
            CheckPacket(Buffer, .SwitchImage, SendPacket)
            CheckPacket(Buffer, .SwitchPos, SendPacket)
            ' Cells are included only when both dimensions are positive. Example: Size 3 by 2
            ' gives 6 cells of five values, 30 values, visited (1,1), (1,2), (2,1) and so on, y
            ' varying fastest.
            If .Size.x > 0 And .Size.y > 0 Then
                ' When SendPacket is False the array is reallocated from the Size just handled, so
                ' the cells written below exist. ReDim without Preserve discards any previous
                ' cells, and row and column 0 are allocated but never visited.
                If Not SendPacket Then ReDim .Cube(.Size.x, .Size.y)

                For x = 1 To .Size.x
                    For y = 1 To .Size.y
                        ' Image, Move, Block, Key and Switch are handled in that order for each
                        ' cell.
                        With .Cube(x, y)
                            CheckPacket(Buffer, .Image, SendPacket)
                            CheckPacket(Buffer, .Move, SendPacket)
                            CheckPacket(Buffer, .Block, SendPacket)
                            CheckPacket(Buffer, .Key, SendPacket)
                            CheckPacket(Buffer, .Switch, SendPacket)
                        End With
                    Next y
                Next x
            End If
        End With

    End Sub

End Module
