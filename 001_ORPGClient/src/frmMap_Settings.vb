' Edits the global Map record in a dialog. Load fills the lists from the puzzle, region, topo,
' condition, NPC and moral tables and copies Map's fields into the controls. NPC slot edits write
' Map.Npc and MapNpcCache at once, so SavedMapNpc keeps the loaded slots for Cancel to put back.
' Puzzle and drill values are edited on the PuzzleQuad and DrillQuad copies, through a combo
' paired with a 1–4 slot scroll bar. They reach Map only in btnOk, which also writes the other
' controls, resizes the tile grid and reloads tiles.
Imports SFML.Audio
Imports System.IO
Imports ORPGClient.modGlobals
Imports ORPGClient.modTypes
Public Class frmMap_Settings

    'frmMap_Settings.vb
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' NPC slot edits have already been written into Map.Npc, so the snapshot taken on load is
        ' copied back over slots 1–50.
        For n As Integer = 1 To 50
            Map.Npc(n) = SavedMapNpc(n)
        Next
        Close()
        Dispose()
        Visible = False
    End Sub

    ''' <summary>
    ''' Working copies of Map.Puzzle and Map.Drill, each holding four slots A–D. They are replaced
    ''' by clones on load and cloned back into Map only in btnOk, so Cancel leaves Map.Puzzle and
    ''' Map.Drill as they were.
    ''' </summary>
    Public PuzzleQuad As New QuadVector(0, 0, 0, 0)
    Public DrillQuad As New QuadVector(0, 0, 0, 0)
    ' Map.Npc as it was on load, put back on Cancel.
    Private SavedMapNpc(50) As Integer

    ''' <summary>
    ''' Each list is filled before its SelectedIndex is set from Map further down, because those
    ''' indexes are row numbers and an index past the last row throws.
    ''' </summary>
    Private Sub frmEditor_MapProperties_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim Dir As New System.IO.DirectoryInfo(Application.StartupPath & "\data files\music\")   ' \music
        Dim MusicFile As IO.FileInfo() = Dir.GetFiles("*.*")
        Dim y As Integer = 6
        Dim i As Integer = 19
        Dim x, z, NPCCount As Long
        ' add the names
        cmbPuzzle.Items.Clear()

        'nothing can be added to this list
        cmbPuzzle.Items.Add("Nothing")
        ' Row 0 is "Nothing" and row n is puzzle n, so a combo row is the puzzle number stored in
        ' a slot, 0 meaning none.
        For NPCCount = 1 To 50
            cmbPuzzle.Items.Add("#" & NPCCount & " " & Puzzle(NPCCount).Name)
        Next
        ' After Clear the index is -1, so this raises cmbPuzzle_SelectedIndexChanged and writes 0
        ' into one slot of the PuzzleQuad that exists before the clone below.
        cmbPuzzle.SelectedIndex = 0

        cmbMapRegion.Items.Clear()
        ' add the names
        For z = 0 To 70
            ' Empty names get a blank row, so a row always matches a region number.
            If Len(MapRegion(z).name(0)) > 0 Then
                cmbMapRegion.Items.Add(MapRegion(z).name(0))
            Else
                cmbMapRegion.Items.Add("")
            End If
        Next
        cmbMapRegion.SelectedIndex = 0

        cmbDrillIndex.Items.Clear()
        'nothing can be added to this list
        cmbDrillIndex.Items.Add("Nothing")
        For NPCCount = 1 To 50
            ' Empty topo names still get a row, so the stored drill index is the topo number.
            If MapTopo(NPCCount).Name <> "" Then
                ' Row n shows topo n, so picking "#4 …" stores 4 in the current drill slot.
                cmbDrillIndex.Items.Add("#" & NPCCount & " " & MapTopo(NPCCount).Name)
            Else
                cmbDrillIndex.Items.Add("#" & NPCCount)
            End If
        Next
        cmbDrillIndex.SelectedIndex = 0
        ' These clones must come after the SelectedIndex = 0 lines above; otherwise those change
        ' events would zero one slot of the copy taken from Map.
        PuzzleQuad = Map.Puzzle.Clone
        DrillQuad = Map.Drill.Clone

        cmbMapCondition.Items.Clear()
        cmbMapCondition.Items.Add("No Event")
        For z = 1 To 500
            ' Row z is condition z, so Map.MapCondition must lie in 0–500 for the assignment
            ' further down.
            cmbMapCondition.Items.Add(z & "# " & Condition(z).Name)
        Next
        ' set values
        txtName.Text = Trim$(Map.Name)
        txtESName.Text = Trim$(Map.ESName)
        txtUp.Text = Map.Up
        txtDown.Text = Map.Down
        txtLeft.Text = Map.Left
        txtRight.Text = Map.Right

        txtBackgroundColor.Text = Map.BackgroundColor
        chkPlayerStore.Checked = Map.PlayerStore

        txtBootMap.Text = Map.BootMap
        txtBootX.Text = Map.BootX
        txtBootY.Text = Map.BootY

        numOffsetX.Value = Map.tileOffset.x
        numOffsetY.Value = Map.tileOffset.y
        txtTileA.Text = Map.tileA
        txtTileB.Text = Map.tileB

        txtAmbience.Text = Map.Ambience
        ' npcs
        cmbMapNpcs.Items.Clear()
        cmbMapNpcs.Items.Add("None")
        For x = 1 To 500
            ' Row x is NPC x and row 0 is "None", so this combo's SelectedIndex is passed straight
            ' to AddMapNpc as the NPC number.
            cmbMapNpcs.Items.Add("" & x & ": " & Npc(x).Name)
        Next
        cmbMapNpcs.SelectedIndex = 0

        lstMapNpcs.Items.Clear()
        For x = 1 To 50
            ' List row x-1 shows slot x. The cache tracks edits, and SavedMapNpc keeps the loaded
            ' values for Cancel.
            MapNpcCache(x) = Map.Npc(x)
            SavedMapNpc(x) = Map.Npc(x)
            If Map.Npc(x) > 0 Then
                lstMapNpcs.Items.Add(x & ": " & Npc(Map.Npc(x)).Name)
            Else
                lstMapNpcs.Items.Add(x & ": No NPC")
            End If
        Next

        lblMap.Text = "Current map: " & Player(MyIndex).GetMap()
        txtMaxX.Text = Map.MaxX
        txtMaxY.Text = Map.MaxY
        ' A ScrollBar throws ArgumentOutOfRangeException if the stored value lies outside its
        ' Minimum–Maximum range.
        scrlFog.Value = Map.Fog
        lblFog.Text = "Fog: " & scrlFog.Value
        scrlFogOpacity.Value = Map.FogOpacity
        lblFogOpacity.Text = "Opacity: " & scrlFogOpacity.Value
        scrlFogSpeed.Value = Map.FogSpeed
        lblFogSpeed.Text = "Speed: " & scrlFogSpeed.Value
        cmbMoral.Items.Clear()
        cmbMoral.Items.Add("None")
        For x = 1 To 40
            cmbMoral.Items.Add($"#{x} {Moral(x).Name}")
        Next
        ' Raises cmbMoral_SelectedIndexChanged, which writes the same value back into Map.Moral.
        ' Rows run from 0 ("None") to 40.
        cmbMoral.SelectedIndex = Map.Moral

        scrlParallax.Value = Map.Parallax
        lblParallax.Text = "Parallax: " & scrlParallax.Value
        scrlNightAlpha.Value = Map.NightAlpha
        lblNightAlpha.Text = $"Night Alpha: {scrlNightAlpha.Value}"
        numInstances.Value = Map.Instance_Max
        numImage.Value = Map.Image
        ' Map.Region is used as a row of the region list.
        cmbMapRegion.SelectedIndex = Map.Region
        cmbDayNight.SelectedIndex = Map.DayNight
        cmbParallax.SelectedIndex = Map.ParallaxType
        cmbMapCondition.SelectedIndex = Map.MapCondition

        Text = $"#{Player(MyIndex).GetMap()} {txtName.Text} - MaxX: {MAX_MAPX} MaxY: {MAX_MAPY}"

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim tempArr(,) As TileRec
        Dim I As Integer
        Dim y As Integer
        Dim tM As Integer
        Dim tX As Integer

        If Not IsNumeric(txtMaxX.Text) Then txtMaxX.Text = Map.MaxX
        ' Non-numeric sizes fall back to the current ones, and sizes above 255 are cut to 255, so
        ' "300" becomes 255 and "abc" becomes Map.MaxX.
        If Val(txtMaxX.Text) > CDbl(Byte.MaxValue) Then txtMaxX.Text = Byte.MaxValue

        If Not IsNumeric(txtMaxY.Text) Then txtMaxY.Text = Map.MaxY
        If Val(txtMaxY.Text) > CDbl(Byte.MaxValue) Then txtMaxY.Text = Byte.MaxValue

        With Map
            .Name = Trim$(txtName.Text)

            .ESName = Trim$(txtESName.Text)
            .Up = Val(txtUp.Text)
            .Down = Val(txtDown.Text)
            .Left = Val(txtLeft.Text)
            .Right = Val(txtRight.Text)
            .BootMap = Val(txtBootMap.Text)
            .BootX = Val(txtBootX.Text)
            .BootY = Val(txtBootY.Text)
            .tileOffset.x = numOffsetX.Value
            .tileOffset.y = numOffsetY.Value
            .tileA = Val(txtTileA.Text)
            .tileB = Val(txtTileB.Text)
            .Ambience = txtAmbience.Text
            .Region = cmbMapRegion.SelectedIndex
            .DayNight = cmbDayNight.SelectedIndex
            .ParallaxType = cmbParallax.SelectedIndex
            .MapCondition = cmbMapCondition.SelectedIndex

            ' A positive cache entry overwrites MapNpc(I).Num. An entry of 0 leaves a nonzero Num
            ' as it was, because the second test only fires when Num is already 0.
            For I = 1 To 50
                'copy from cache
                If MapNpcCache(I) > 0 Then
                    MapNpc(I).Num = MapNpcCache(I)
                End If
                If MapNpc(I).Num = 0 Then
                    MapNpc(I).Num = MapNpcCache(I)
                End If
            Next

            ' The old grid and its bounds must be read before MaxX and MaxY are overwritten and
            ' ReDim clears Map.Tile.
            tempArr = Map.Tile.Clone
            tX = Map.MaxX
            y = Map.MaxY

            .MaxX = Val(txtMaxX.Text)
            .MaxY = Val(txtMaxY.Text)
            ReDim Map.Tile(0 To .MaxX, 0 To .MaxY)
            ' Only the overlap is copied. Going from 30×20 to 25×40 copies x 0–25 and y 0–20, and
            ' rows 21–40 stay at TileRec defaults.
            If tX > .MaxX Then tX = .MaxX
            If y > .MaxY Then y = .MaxY
            For tM = 0 To tX
                For I = 0 To y
                    .Tile(tM, I) = tempArr(tM, I)
                Next I
            Next tM
            .Fog = scrlFog.Value
            .FogOpacity = scrlFogOpacity.Value
            .FogSpeed = scrlFogSpeed.Value

            .Parallax = scrlParallax.Value
            .NightAlpha = scrlNightAlpha.Value
            .Instance_Max = numInstances.Value
            .Image = numImage.Value
            ' The edited puzzle and drill slots reach Map only here.
            .Puzzle = PuzzleQuad.Clone
            .Drill = DrillQuad.Clone

            .BackgroundColor = txtBackgroundColor.Text
            .PlayerStore = chkPlayerStore.Checked

            'reload all tiles
            If IsNumeric((txtTileA.Text)) Then LoadAllTiles(Convert.ToInt32(txtTileA.Text))
        End With
        Me.Close()
        Dispose()
        Visible = False
    End Sub

    Private Sub scrlFogSpeed_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlFogSpeed.Scroll
        ' Current* values feed the live preview while the scroll bar moves. Map.FogSpeed and the
        ' other fields are only set in btnOk.
        lblFogSpeed.Text = "Speed: " & scrlFogSpeed.Value
        CurrentFogSpeed = scrlFogSpeed.Value
    End Sub

    Private Sub scrlFogOpacity_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlFogOpacity.Scroll
        lblFogOpacity.Text = "Opacity: " & scrlFogOpacity.Value
        CurrentFogOpacity = scrlFogOpacity.Value
    End Sub

    Private Sub scrlParallax_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlParallax.Scroll
        lblParallax.Text = "Parallax: " & scrlParallax.Value
        CurrentParallax = scrlParallax.Value
    End Sub

    Private Sub scrlNightAlpha_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlNightAlpha.Scroll
        lblNightAlpha.Text = $"Night Alpha: {scrlNightAlpha.Value}"
        CurrentNightAlpha = scrlNightAlpha.Value
    End Sub

    Private Sub scrlFog_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlFog.Scroll
        lblFog.Text = "Fog: " & scrlFog.Value
        CurrentFog = scrlFog.Value
    End Sub

    Private Sub cmdDelNPC_Click(sender As Object, e As EventArgs) Handles cmdDelNPC.Click
        Dim x As Long
        ' With no selection SelectedIndex is -1, so x becomes 0 and nothing is deleted.
        x = lstMapNpcs.SelectedIndex + 1

        If x > 0 Then
            ' Reset the cache.
            MapNpcCache(x) = 0
            Map.Npc(x) = MapNpcCache(x)
            ' We know its greater than 0, so delete it.
            lstMapNpcs.Items.RemoveAt(x - 1)
            lstMapNpcs.Items.Insert(x - 1, x & ": No NPC")
            lstMapNpcs.SelectedIndex = x - 1
        End If
    End Sub

    Private Sub scrlPuzzle_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlPuzzle.Scroll
        Dim soundindex As Integer
        ' Scroll values 1–4 pick slots A–D. Any other value leaves soundindex at 0, which selects
        ' "Nothing", and the change handler then writes to no slot.
        Select Case scrlPuzzle.Value
            Case 1
                soundindex = PuzzleQuad.A
            Case 2
                soundindex = PuzzleQuad.B
            Case 3
                soundindex = PuzzleQuad.C
            Case 4
                soundindex = PuzzleQuad.D
        End Select
        ' This raises cmbPuzzle_SelectedIndexChanged, which writes the same value back into the
        ' same slot, so browsing slots changes nothing.
        cmbPuzzle.SelectedIndex = soundindex
    End Sub

    Private Sub cmbPuzzle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPuzzle.SelectedIndexChanged
        Dim soundindex As Integer
        soundindex = cmbPuzzle.SelectedIndex

        ' With the scroll bar at 2, picking row 7 sets PuzzleQuad.B to 7.
        Select Case scrlPuzzle.Value
            Case 1
                PuzzleQuad.A = soundindex
            Case 2
                PuzzleQuad.B = soundindex
            Case 3
                PuzzleQuad.C = soundindex
            Case 4
                PuzzleQuad.D = soundindex
        End Select
    End Sub

    Private Sub cmbDrillIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDrillIndex.SelectedIndexChanged
        Dim soundindex As Integer
        soundindex = cmbDrillIndex.SelectedIndex
        ' Same slot mapping as the puzzle pair, with topo numbers as the stored values.
        Select Case scrlDrillIndex.Value
            Case 1
                DrillQuad.A = soundindex
            Case 2
                DrillQuad.B = soundindex
            Case 3
                DrillQuad.C = soundindex
            Case 4
                DrillQuad.D = soundindex
        End Select
    End Sub

    Private Sub scrlDrillIndex_Scroll(sender As Object, e As ScrollEventArgs) Handles scrlDrillIndex.Scroll
        Dim soundindex As Integer
        Select Case scrlDrillIndex.Value
            Case 1
                soundindex = DrillQuad.A
            Case 2
                soundindex = DrillQuad.B
            Case 3
                soundindex = DrillQuad.C
            Case 4
                soundindex = DrillQuad.D
        End Select
        ' As with the puzzle pair, the change event this raises writes the same index back into
        ' the same slot.
        cmbDrillIndex.SelectedIndex = soundindex
    End Sub

    Private Sub cmbMoral_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMoral.SelectedIndexChanged
        ' Written into Map at once, not in btnOk, and Cancel does not put it back.
        Map.Moral = cmbMoral.SelectedIndex
    End Sub

    Private Sub BtnDefaultMapSize_Click(sender As Object, e As EventArgs) Handles btnDefaultMapSize.Click
        ' Only the text boxes change. Map's size and tile grid follow when btnOk is pressed.
        txtMaxX.Text = MinMapX
        txtMaxY.Text = MinMapY
    End Sub

    ''' <summary>
    ''' lstIndex is the slot, taken from list row + 1, and npcNum is the NPC combo row. Both must be
    ''' positive, so an empty selection (row -1 gives 0) or "None" is ignored. Map.Npc changes at
    ''' once, and Cancel restores it from SavedMapNpc.
    ''' </summary>
    Sub AddMapNpc(lstIndex As Short, npcNum As UShort)
        If (lstIndex > 0 And npcNum > 0) Then
            MapNpcCache(lstIndex) = npcNum
            Map.Npc(lstIndex) = MapNpcCache(lstIndex)
            lstMapNpcs.Items.RemoveAt(lstIndex - 1)
            lstMapNpcs.Items.Insert(lstIndex - 1, $"{lstIndex}: {Npc(Map.Npc(lstIndex)).Name}")
            lstMapNpcs.SelectedIndex = lstIndex - 1
        End If
    End Sub

    ''' <summary>
    ''' The same row replacement as AddMapNpc, but it empties the slot. It is also reached through
    ''' the Delete key.
    ''' </summary>
    Public Sub DelMapNpc(lstIndex As Short)
        If (lstIndex > 0) Then
            MapNpcCache(lstIndex) = 0
            Map.Npc(lstIndex) = MapNpcCache(lstIndex)
            lstMapNpcs.Items.RemoveAt(lstIndex - 1)
            lstMapNpcs.Items.Insert(lstIndex - 1, $"{lstIndex}: No NPC")
            lstMapNpcs.SelectedIndex = lstIndex - 1
        End If
    End Sub

    Private Sub cmdSaveNPC_Click(sender As Object, e As EventArgs) Handles cmdSaveNPC.Click
        ' An empty list selection gives slot 0, which AddMapNpc ignores.
        AddMapNpc(lstMapNpcs.SelectedIndex + 1, cmbMapNpcs.SelectedIndex)
    End Sub

    Private Sub lstMapNpcs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMapNpcs.SelectedIndexChanged
        ' Exit out early while shift is held
        If (ShiftDown) Then Exit Sub

        If (Me.lstMapNpcs.SelectedIndex = -1) Then Exit Sub

        ' Only filled slots move the combo to their NPC number. Empty slots leave the last choice
        ' in place, ready for the next Enter or save.
        If MapNpcCache((Me.lstMapNpcs.SelectedIndex + 1)) > 0 Then
            Me.cmbMapNpcs.SelectedIndex = MapNpcCache((Me.lstMapNpcs.SelectedIndex + 1))
        End If
    End Sub

    Private Sub lstMapNpcs_KeyDown(sender As Object, e As KeyEventArgs) Handles lstMapNpcs.KeyDown
        ' Enter assigns the chosen NPC to the selected slot and Delete empties it, through the
        ' same methods as the buttons.
        Select Case e.KeyCode
            Case Keys.Enter
                AddMapNpc(lstMapNpcs.SelectedIndex + 1, cmbMapNpcs.SelectedIndex)
            Case Keys.Delete
                DelMapNpc(lstMapNpcs.SelectedIndex + 1)
        End Select
    End Sub

End Class
