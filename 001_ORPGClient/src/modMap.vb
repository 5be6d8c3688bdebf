' Manages the client's copy of the current map: it resets the shared Map structure and transient
' per-map client state, packs the map into a byte array, finishes a map load, and converts map
' pixel positions to screen positions. ClearMap resets Map while holding MapLock and sizes the
' tile grid and NPC array that ServerMapData later walks. ServerMapData writes fields in a fixed
' order, so any reader must consume them in that same order. MapDone runs after a map arrives: it
' places the camera, clears action messages, and finally clears GettingMap and sets CanMoveNow.
Imports System.Threading
Imports SFML.Graphics
Imports SFML.System

Module modMap
    Public patotest As Integer

    Public Sub ClearMapTemp()
        'clear all npcs and map items and data
        ClearMapNpcs()
        ClearMapItems()
        ClearMiniMap()

        For i = 0 To 15
            ' A buff slot is wiped only when its Timer is 0, so buffs still counting down survive
            ' the map change.
            If PlayerBuffs(i).Timer = 0 Then
                PlayerBuffs(i) = Nothing
            End If
        Next

        Player(MyIndex).Moving = False

        InShop = 0
        InForge = 0

        Player(MyIndex).MagicShield.status = False

        Player(MyIndex).SpellBuffer = Nothing

        Timer(4) = 0
        drillDepth = 0
        canDrill = True

        WhiteScreenBug = False
    End Sub

    Public Function ServerMapData() As Byte()
        Try
            Dim tileList As Vector2() = Nothing
            Dim tileCount As Integer
            Dim x As Integer, y As Integer, dataChanged As Boolean
            Dim mapNum As Integer

            mapNum = Player(MyIndex).GetMap()

            Using buffer As New ByteBuffer
                buffer.WriteUShort(mapNum)
                buffer.WriteString(Map.Name)
                buffer.WriteString(Map.ESName)
                buffer.WriteByte(Map.MaxX)
                buffer.WriteByte(Map.MaxY)

                buffer.WriteInteger(Map.Revision)
                buffer.WriteInteger(Map.Region)
                buffer.WriteInteger(Map.Image)
                buffer.WriteInteger(Map.Moral)
                buffer.WriteInteger(Map.Up)
                buffer.WriteInteger(Map.Down)
                buffer.WriteInteger(Map.Left)
                buffer.WriteInteger(Map.Right)
                buffer.WriteInteger(Map.BootMap)
                buffer.WriteInteger(Map.BootX)
                buffer.WriteInteger(Map.BootY)
                buffer.WriteInteger(Map.Fog)
                buffer.WriteByte(Map.FogOpacity)
                buffer.WriteInteger(Map.FogSpeed)
                buffer.WriteInteger(Map.tileA)
                buffer.WriteInteger(Map.tileB)
                buffer.WriteInteger(Map.DayNight)
                buffer.WriteInteger(Map.Parallax)
                buffer.WriteByte(Map.ParallaxType)
                buffer.WriteString(Map.Ambience)
                buffer.WriteInteger(Map.NightAlpha)
                buffer.WriteInteger(Map.Instance_Max)

                buffer.WriteInteger(Map.MapCondition)

                buffer.WriteVector2(New Vector2(Map.Puzzle.A, Map.Puzzle.B))
                buffer.WriteVector2(New Vector2(Map.Puzzle.C, Map.Puzzle.D))

                buffer.WriteVector2(New Vector2(Map.Drill.A, Map.Drill.B))
                buffer.WriteVector2(New Vector2(Map.Drill.C, Map.Drill.D))

                buffer.WriteVector2(Map.tileOffset)

                ' Both loops use inclusive bounds, so a MaxX of 10 and a MaxY of 10 scan 121
                ' tiles. A tile is queued only if its Type is nonzero, its Topo is positive or it
                ' has a DirBlock; tiles where all three are zero are not written.
                For x = 0 To Map.MaxX
                    For y = 0 To Map.MaxY
                        With Map.Tile(x, y)
                            dataChanged = False

                            'cached tile?
                            Select Case .Type
                            Case 0
                            Case Else
                                dataChanged = True
                            End Select

                            If .Topo > 0 Then dataChanged = True

                            If .DirBlock > 0 Then
                                dataChanged = True
                            End If

                            If dataChanged Then
                                tileCount += 1
                                ' tileList is 1-based and index 0 stays unused. Each hit grows the
                                ' array by one with ReDim Preserve, so three flagged tiles end up
                                ' in tileList(1) to tileList(3).
                                ReDim Preserve tileList(tileCount)
                                tileList(tileCount) = New Vector2(x, y)
                            End If
                        End With
                    Next
                Next

                'Send
                buffer.WriteInteger(tileCount)
                ' The count written just above tells the reader how many tile records follow,
                ' including 0 when no tile qualified.
                If tileCount > 0 Then
                    For i = 1 To tileCount
                        x = tileList(i).x
                        y = tileList(i).y

                        buffer.WriteVector2(tileList(i))

                        buffer.WriteByte(Map.Tile(x, y).DirBlock)

                        buffer.WriteByte(Map.Tile(x, y).Type)

                        ' Types 0, 1, 4 and 11 carry no Data fields. For example, a type 2 tile
                        ' with Topo 3 writes a vector, a DirBlock byte, a Type byte, three
                        ' integers, a string, Topo and then DataTopo1.
                        Select Case Map.Tile(x, y).Type
                        Case 0, 1, 4, 11
                        Case Else
                            buffer.WriteInteger(Map.Tile(x, y).Data1)
                            buffer.WriteInteger(Map.Tile(x, y).Data2)
                            buffer.WriteInteger(Map.Tile(x, y).Data3)
                            buffer.WriteString(Map.Tile(x, y).Data4)
                        End Select

                        buffer.WriteInteger(Map.Tile(x, y).Topo)

                        If Map.Tile(x, y).Topo > 0 Then
                            buffer.WriteInteger(Map.Tile(x, y).DataTopo1)
                        End If

                    Next
                End If

                ' Only NPC slots 1 to 50 are sent, and index 0 of the 0..50 array that ClearMap
                ' creates is skipped.
                For x = 1 To 50
                    buffer.WriteInteger(Map.Npc(x))
                Next

                buffer.WriteString(Map.BackgroundColor)
                buffer.WriteBoolean(Map.PlayerStore)

                Return buffer.ToArray

            End Using
        Catch ex As Exception
            ' After any exception the message box is shown and control falls through to Return
            ' Nothing, so the caller gets Nothing instead of a partial buffer.
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try

        Return Nothing
    End Function

    Public Sub MapDone()

        Try
            Call SetCamera()

            ' patotest ends up 1 when tileB is positive and 0 otherwise.
            If Map.tileB > 0 Then patotest = 1 Else patotest = 0

            ' Action message slots 1 to 255 are cleared, and slot 0 is not touched.
            For i = 1 To 255
                ClearActionMsg(i)
            Next

            If InShop > 0 Then
                Close_Shop() ' Force the shop closed
            End If
            ' Play new music
            If Options.Music Then
                ' The music track is chosen through the region table, using Map.Region as the
                ' index.
                Call PlayMusic(MapRegion(Map.Region).music.name, 0.9)
            End If

            ' An exception earlier in this method sets both flags in the handler below.
            GettingMap = False
            CanMoveNow = True
        Catch ex As Exception
            GetExceptionInfo(ex)
            GettingMap = False
            CanMoveNow = True
        End Try
    End Sub

    ''' <summary>
    ''' The Short arguments widen to Integer for the two axis helpers.
    ''' </summary>
    Public Function ConvertMapPos(X As Short, Y As Short) As Vector2
        Return New Vector2(ConvertMapX(X), ConvertMapY(Y))
    End Function

    Public Function ConvertMapX(X As Integer) As Integer
        ' Subtracts the view's left edge in pixels (32 per tile) and then the camera offset. For
        ' example, X = 400 with TileView.left = 5 and Camera.Left = 16 gives 400 - 160 - 16 = 224.
        Return (X - TileView.left * 32) - Camera.Left
    End Function

    Public Function ConvertMapY(Y As Integer) As Integer
        ' Uses the same conversion as ConvertMapX, but with the view's top edge and Camera.Top.
        Return (Y - TileView.top * 32) - Camera.Top
    End Function

    Public Sub ClearMap()
        ' Any other code that takes MapLock cannot observe Map while it is half reset.
        SyncLock MapLock
            Map.Name = ""
            Map.ESName = ""
            Map.BackgroundColor = ""
            Map.MaxX = MAX_MAPX
            Map.MaxY = MAX_MAPY
            Map.PlayerStore = False
            Map.BootMap = 0
            Map.BootX = 0
            Map.BootY = 0
            Map.Down = 0
            Map.Left = 0
            Map.Moral = 1
            Map.Region = 0
            Map.Image = 0
            Map.Revision = 0
            Map.Right = 0
            Map.Up = 0
            Map.tileOffset = New Vector2(0, 0)
            ' The grid is reallocated at the default MAX_MAPX by MAX_MAPY size. The following loop
            ' still sets every field, because ReDim leaves the Data4 strings as Nothing, and the
            ' loop replaces them with empty strings.
            ReDim Map.Tile(Map.MaxX, Map.MaxY)
            ' tmrEnvinroment is reallocated with indices 0 to 32, which discards its previous
            ' contents.
            ReDim tmrEnvinroment(32)
            For X = 0 To Map.MaxX
                For Y = 0 To Map.MaxY
                    Map.Tile(X, Y).Data1 = 0
                    Map.Tile(X, Y).Data2 = 0
                    Map.Tile(X, Y).Data3 = 0
                    Map.Tile(X, Y).Data4 = ""
                    Map.Tile(X, Y).DirBlock = 0
                    Map.Tile(X, Y).Type = 0
                    Map.Tile(X, Y).Topo = 0
                    Map.Tile(X, Y).DataTopo1 = 0
                Next
            Next

            ' Npc is resized to 0..50 to match the 1 to 50 loop in ServerMapData.
            ReDim Map.Npc(50)
            Map.Puzzle = New QuadVector(0, 0, 0, 0)
            Map.Drill = New QuadVector(0, 0, 0, 0)
            Map.tileOffset = New Vector2(0, 0)
            Map.Fog = 0
            Map.FogOpacity = 0
            Map.FogSpeed = 0
            Map.tileA = 0
            Map.tileB = 0
            Map.NightAlpha = 0
            Map.Ambience = ""
        End SyncLock
    End Sub
End Module
