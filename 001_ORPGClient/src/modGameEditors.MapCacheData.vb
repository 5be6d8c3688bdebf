Option Explicit On

Imports dso_client_lib
Imports SFML.System

Partial Module modGameEditors

    ''' <summary>
    ''' Reads or writes the map's runtime state through one list of CheckPacket calls, with
    ''' SendPacket choosing the direction. The order of those calls is therefore the packet layout:
    ''' NPCs, items, resources, event count, puzzles and travel flag, and then, when reading only,
    ''' events and traps. Adding, removing or reordering a field shifts every field after it.
    ''' </summary>
    Public Sub MapCacheData(ByRef buffer As ByteBuffer, SendPacket As Boolean)
        Dim i As Integer
        Dim n As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim mapItemNum As UShort
        Dim playerNum As UShort
        Try

            ' Mapnpcs
            CheckPacket(buffer, modGlobals.MapNpc_HighIndex, SendPacket)
            ' Slots run from 1 to the high index, so slot 0 is never sent. With a high index of 0,
            ' only the count itself goes through the buffer.
            If modGlobals.MapNpc_HighIndex > 0 Then
                For i = 1 To modGlobals.MapNpc_HighIndex

                    With modTypes.MapNpc(i)
                        CheckPacket(buffer, .num, SendPacket)
                        ' Pos is given a Vector2 before CheckPacket receives it, so there is
                        ' always an object to fill or to write.
                        If IsNothing(.Pos) Then
                            .Pos = New Vector2(0, 0)
                        End If

                        CheckPacket(buffer, .Pos, SendPacket)

                        CheckPacket(buffer, .dir, SendPacket)

                        CheckPacket(buffer, .Vital(1), SendPacket)
                        CheckPacket(buffer, .HPSetTo, SendPacket)

                        ' Paperdoll slots go through only for NPC types with flag 21 set. The
                        ' reading and writing sides must agree on that flag, or the buffer falls
                        ' out of step.
                        If modTypes.Npc(.num).bool(21) Then
                            If IsNothing(.Paperdoll) Then
                                ' ReDim (16) gives elements 0 to 16, and the loop uses 1 to 16. An
                                ' existing array is kept as it is.
                                ReDim .Paperdoll(16)
                            End If
                            For n = 1 To 16
                                CheckPacket(buffer, .Paperdoll(n), SendPacket)
                            Next
                        End If
                    End With
                Next
            End If
            ' Map Items
            CheckPacket(buffer, modGlobals.MapItems_HighIndex, SendPacket)
            If modGlobals.MapItems_HighIndex > 0 Then
                For i = 1 To modGlobals.MapItems_HighIndex

                    With modTypes.MapItem(i)
                        CheckPacket(buffer, .Item.num, SendPacket)
                        CheckPacket(buffer, .Item.value, SendPacket)
                        CheckPacket(buffer, .Slot, SendPacket)

                        ' The six stats, 0 to 5, are in the packet only when the item's
                        ' Enhancement value is above 0.
                        If GetItemInt(.Item.num, modEnumerations.MyItemInt.Enhancement) > 0 Then
                            For n = 0 To 5
                                CheckPacket(buffer, .Stat(n), SendPacket)
                            Next
                        End If
                        If IsNothing(.pos) Then
                            .pos = New Vector2(0, 0)
                        End If
                        CheckPacket(buffer, .pos, SendPacket)
                    End With
                Next
            End If
            ' Map Resource Cache
            CheckPacket(buffer, modGlobals.Resource_Index, SendPacket)
            If modGlobals.Resource_Index > 0 Then
                ' ReDim without Preserve throws away every earlier resource entry, so each Frame
                ' starts at 0 and the frame choice below runs again.
                ReDim modGlobals.MapResource(modGlobals.Resource_Index)
                For i = 1 To modGlobals.Resource_Index

                    With modGlobals.MapResource(i)
                        CheckPacket(buffer, .ResourceState, SendPacket)
                        CheckPacket(buffer, .X, SendPacket)
                        CheckPacket(buffer, .Y, SendPacket)
                        CheckPacket(buffer, .Shadow, SendPacket)

                        ' Links the tile back to cache entry i. Data1 on that tile is then read as
                        ' the resource type number, reusing n.
                        modTypes.Map.Tile(.X, .Y).Temp.resourceIndex = i
                        n = modTypes.Map.Tile(.X, .Y).Data1
                        ' A ResourceState above 0 picks the exhausted image, and 0 picks the
                        ' normal image.
                        Dim resId As Integer = IIf(.ResourceState > 0, modTypes.Resource(n).ExhaustedImage, modTypes.Resource(n).ResourceImage)

                        If Not IsNothing(Tex_Resources(resId)) Then
                            ' A texture wider than it is tall counts as a strip of square frames.
                            ' For example, a 128 by 32 texture gives rand(1, 4).
                            If Tex_Resources(resId).Size.Y < Tex_Resources(resId).Size.X Then
                                If .Frame = 0 Then
                                    .Frame = rand(1, (Tex_Resources(resId).Size.X / Tex_Resources(resId).Size.Y))
                                End If
                            End If
                        End If
                        ' When no frame has been chosen yet and the resource type has NormalRandom
                        ' set, the frame falls back to rand(1, 2).
                        If .Frame = 0 And modTypes.Resource(n).NormalRandom Then
                            .Frame = rand(1, 2)
                        End If
                    End With
                Next

                modGlobals.Resources_Init = True
            Else

                ' With no resources, the flag is cleared and the array is cut down to two blank
                ' entries.
                modGlobals.Resources_Init = False
                ReDim modGlobals.MapResource(1)
            End If


            ' Events
            CheckPacket(buffer, modTypes.Map.Temp.EventCount, SendPacket)
            If modTypes.Map.Temp.EventCount > 0 Then
                ' The event array is sized here from EventCount. When reading, it is sized again
                ' further down.
                ReDim modTypes.Map.Temp.Events(modTypes.Map.Temp.EventCount)
            End If
            '# Puzzle

            If modTypes.Map.Puzzle.Count > 0 Then
                ' The puzzle count comes from the local map, not from the buffer, so both sides
                ' must hold the same puzzle list for this map.
                For i = 1 To modTypes.Map.Puzzle.Count
                    With modTypes.PlayPuzzle(modTypes.Map.Puzzle.Index(i))
                        ' When reading, the vectors are reset to new objects so that CheckPacket
                        ' fills fresh values.
                        If Not SendPacket Then
                            .Data.Size = New Vector2(0, 0)
                            .Data.Point = New Vector2(0, 0)
                            .Data.SwitchPos = New Vector2(0, 0)

                        End If
                        CheckPacket(buffer, .Status, SendPacket)
                        CheckPacket(buffer, .Data.Size, SendPacket)
                        CheckPacket(buffer, .Data.Point, SendPacket)
                        CheckPacket(buffer, .Data.SwitchImage, SendPacket)
                        CheckPacket(buffer, .Data.SwitchPos, SendPacket)

                        ' The cube grid is rebuilt from the Size that was just passed through. For
                        ' example, a size of 3 by 2 gives 6 cells, which means 30 CheckPacket
                        ' calls at five fields each.
                        ReDim .Data.Cube(.Data.Size.x, .Data.Size.y)
                        For X = 1 To .Data.Size.x
                            For Y = 1 To .Data.Size.y

                                With .Data.Cube(X, Y)
                                    CheckPacket(buffer, .Image, SendPacket)
                                    CheckPacket(buffer, .Block, SendPacket)
                                    CheckPacket(buffer, .Move, SendPacket)
                                    CheckPacket(buffer, .Switch, SendPacket)
                                    CheckPacket(buffer, .Key, SendPacket)
                                End With
                            Next
                        Next
                    End With
                Next
            End If
            CheckPacket(buffer, modTemp.TravelActive, SendPacket)
            ' Events and traps are only read in this method. The event count is taken straight
            ' from the buffer with ReadUShort and is not handled by CheckPacket.
            If Not SendPacket Then
                ' Clear events if needed
                ReDim modTypes.Map.Temp.Events(buffer.ReadUShort(True))
                ' Set up the events if there are any.
                If modTypes.Map.Temp.Events.Length > 1 Then
                    ' ReDim (k) creates k + 1 elements, so the loop runs to Length - 1. For
                    ' example, a count of 3 gives a Length of 4 and covers events 1 to 3.
                    For i = 1 To modTypes.Map.Temp.Events.Length - 1
                        With modTypes.Map.Temp.Events(i)
                            ' A Nothing name is replaced with an empty string before CheckPacket
                            ' receives it.
                            If String.IsNullOrEmpty(.Name) Then
                                .Name = ""
                            End If
                            'Add for safety
                            If IsNothing(.Pos) Then .Pos = New Vector2(0, 0)
                            ' As with Pos, each vector needs an object before CheckPacket fills
                            ' it.
                            If IsNothing(.myFrame) Then .myFrame = New Vector2(0, 0)
                            If IsNothing(.Offset) Then .Offset = New Vector2(0, 0)

                            CheckPacket(buffer, .Mode, SendPacket)
                            CheckPacket(buffer, .Sprite, SendPacket)
                            CheckPacket(buffer, .Mask, SendPacket)
                            CheckPacket(buffer, .Name, SendPacket)
                            CheckPacket(buffer, .Pos, SendPacket)
                            CheckPacket(buffer, .myFrame, SendPacket)
                            CheckPacket(buffer, .Width, SendPacket)
                            CheckPacket(buffer, .Height, SendPacket)
                            CheckPacket(buffer, .Offset, SendPacket)

                        End With
                    Next
                End If
                '# Trap
                CheckPacket(buffer, n, SendPacket)
                ' Here n is reused as the number of trap entries.
                If n > 0 Then
                    For i = 1 To n
                        CheckPacket(buffer, playerNum, SendPacket) 'just sent the player index
                        CheckPacket(buffer, mapItemNum, SendPacket)


                        ' A value of 0 means there is no trap. In that case the entry ends after
                        ' the two numbers, and no duration or position follows.
                        If mapItemNum > 0 Then
                            modTypes.Player(playerNum).Trap.Spell = mapItemNum
                            ' The duration is read into a UShort local and then copied onto the
                            ' player's trap.
                            Dim trapDuration As UShort = 0
                            CheckPacket(buffer, trapDuration, SendPacket)
                            modTypes.Player(playerNum).Trap.Duration = trapDuration

                            CheckPacket(buffer, modTypes.Player(playerNum).Trap.X, SendPacket)
                            CheckPacket(buffer, modTypes.Player(playerNum).Trap.Y, SendPacket)
                        End If
                    Next

                End If
            End If

        Catch ex As Exception
            ' Any exception is reported and swallowed. Fields and arrays already handled keep the
            ' values they had when the error came up.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Passes one animation's name, sound and per-layer values through CheckPacket, in the same
    ''' two-way style as MapCacheData.
    ''' </summary>
    Public Sub AnimationData(ByRef buffer As ByteBuffer, Num As Integer, Optional ByVal SendPacket As Boolean = False)
        Dim i As Integer

        Try


            With modTypes.Animation(Num)
                CheckPacket(buffer, .Name, SendPacket)
                CheckPacket(buffer, .Sound, SendPacket)
                CheckPacket(buffer, .SoundValue, SendPacket)
                ' The layer count is taken from the existing local array and is not sent, so both
                ' sides need the same layer bounds.
                For i = 0 To UBound(.layer)
                    CheckPacket(buffer, .layer(i).frames, SendPacket)

                    CheckPacket(buffer, .layer(i).repeat, SendPacket)

                    CheckPacket(buffer, .layer(i).duration, SendPacket)

                    CheckPacket(buffer, .layer(i).sprite, SendPacket)

                    CheckPacket(buffer, .layer(i).offset.x, SendPacket)

                    CheckPacket(buffer, .layer(i).offset.y, SendPacket)

                    CheckPacket(buffer, .layer(i).color, SendPacket)

                Next
            End With

        Catch ex As Exception
            ' Errors are reported without being rethrown, which leaves the animation partly
            ' filled.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module
