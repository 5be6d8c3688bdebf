''' <summary>
''' Edits the in-memory MapAnimation records through form controls: scrlMapNum picks which map's
''' record is edited, and scrlNum picks which entry of that record's Anim array is edited.
''' scrlNum_Scroll copies every field of the chosen record into the controls. Each other change
''' handler writes its control's value straight back into that same record, so edits stay in memory
''' until SaveEditorData runs. Loading sets the controls, so the write-back handlers fire during a
''' load and store the values just read. Save and Close both call SaveEditorData with 19 and differ
''' only in the second argument.
''' </summary>
Public Class frmEditor_MapAnimation

    ''' <summary>
    ''' Index of the Anim entry being edited, taken from scrlNum; every per-animation handler pairs
    ''' it with scrlMapNum.Value to find the entry it writes.
    ''' </summary>
    Private MapIndex As Long

    Private Sub frmEditor_MapAnimation_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A ValueChanged event fires only when the value really changes, so the editor is
        ' loaded once more here; otherwise edits would go to slot 0, which is never saved.
        scrlNum.Value = 1
        scrlMapNum.Value = 1
        scrlNum_Scroll(scrlNum, EventArgs.Empty)

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        ' Same call as cmdSave_Click except that the second argument is False here and True there.
        SaveEditorData(19, False, False)

    End Sub

    ''' <summary>
    ''' Handles both scrollbars, so changing either the map or the slot reloads every control from
    ''' the newly chosen record.
    ''' </summary>
    Private Sub scrlNum_Scroll(sender As Object, e As EventArgs) Handles scrlNum.ValueChanged, scrlMapNum.ValueChanged
        ' Must be set before the controls are filled: their handlers fire while they are filled
        ' and index Anim(MapIndex), so a stale index would copy this slot's values into the
        ' previously edited slot.
        MapIndex = scrlNum.Value

        fraMap.Text = "Map Animation - " + CStr(MapIndex)

        With MapAnimation(scrlMapNum.Value)
            ' update
            Me.Text = $"#{scrlMapNum.Value} {AdminInfo.Map(scrlMapNum.Value)} ({World(.World).Name})"

            ' Scrollbar and NumericUpDown setters throw ArgumentOutOfRangeException when a stored
            ' value lies outside the control's Minimum..Maximum, so the control ranges must cover
            ' every value the data can hold.
            scrlSprite.Value = .Anim(MapIndex).Sprite
            scrlX.Value = .Anim(MapIndex).X
            scrlY.Value = .Anim(MapIndex).Y
            ' Selecting index 0 here runs cmbSize_SelectedIndexChanged, which enables the width
            ' and height boxes.
            cmbSize.SelectedIndex = .Anim(MapIndex).Size
            scrlXOffset.Value = .Anim(MapIndex).XOffset
            scrlYOffset.Value = .Anim(MapIndex).YOffset
            cmbWorld.SelectedIndex = .World
            numWidth.Value = .Anim(MapIndex).CustomSize.x
            numHeight.Value = .Anim(MapIndex).CustomSize.y
            ' Layer is kept as 1 or 2, and only 2 shows as checked; a stored 0 shows unchecked,
            ' and unchecking the box writes 1.
            If .Anim(MapIndex).Layer = 2 Then
                chkLayer.Checked = True
            Else
                chkLayer.Checked = False
            End If

            ' Frames, Looop and Transport are stored as 0 or 1, and only 1 shows as checked.
            If .Anim(MapIndex).Frames = 1 Then
                chkFrames.Checked = True
            Else
                chkFrames.Checked = False
            End If

            If .Anim(MapIndex).Looop = 1 Then
                chkLoop.Checked = True
            Else
                chkLoop.Checked = False
            End If

            If .Anim(MapIndex).Transport = 1 Then
                chkTransport.Checked = True
            Else
                chkTransport.Checked = False
            End If

            ' CDec is needed because NumericUpDown.Value is Decimal; the matching handlers below
            ' convert it back implicitly when they store it.
            numWeatherSpeed.Value = CDec(.WeatherSpeed)
            scrlWeatherType.Value = .WeatherType
            numWeatherRate.Value = CDec(.WeatherRate)
            scrlEarthType.Value = .EarthType
            scrlEarthSprite1.Value = .EarthSprite1
            scrlEarthSprite2.Value = .EarthSprite2
            scrlEarthSprite3.Value = .EarthSprite3
        End With

    End Sub

    Private Sub scrlSprite_Scroll(sender As Object, e As EventArgs) Handles scrlSprite.ValueChanged

        ' A value of 0 or less is shown as "Sprite: 0", but the actual value is still stored
        ' below.
        If scrlSprite.Value > 0 Then
            lblSprite.Text = "Sprite: " + CStr(scrlSprite.Value)
        Else
            lblSprite.Text = "Sprite: 0"
        End If

        MapAnimation(scrlMapNum.Value).Anim(MapIndex).Sprite = scrlSprite.Value

    End Sub

    Private Sub scrlMapNum_Scroll(sender As Object, e As EventArgs) Handles scrlMapNum.ValueChanged

        ' Only updates the label; the reload for the new map is done by scrlNum_Scroll, which
        ' handles this same event.
        lblMapNum.Text = "Map: " + CStr(scrlMapNum.Value)

    End Sub

    Private Sub scrlX_Scroll(sender As Object, e As EventArgs) Handles scrlX.ValueChanged

        lblX.Text = "X: " + CStr(scrlX.Value)
        MapAnimation(scrlMapNum.Value).Anim(MapIndex).X = scrlX.Value

    End Sub

    Private Sub scrlY_Scroll(sender As Object, e As EventArgs) Handles scrlY.ValueChanged

        lblY.Text = "Y: " + CStr(scrlY.Value)
        MapAnimation(scrlMapNum.Value).Anim(MapIndex).Y = scrlY.Value

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        SaveEditorData(19, True, False)

    End Sub

    Private Sub chkLayer_CheckedChanged(sender As Object, e As EventArgs) Handles chkLayer.CheckedChanged

        If chkLayer.Checked = False Then
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Layer = 1
        Else
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Layer = 2
        End If

    End Sub

    Private Sub chkFrames_CheckedChanged(sender As Object, e As EventArgs) Handles chkFrames.CheckedChanged

        If chkFrames.Checked = False Then
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Frames = 0
        Else
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Frames = 1
        End If

    End Sub

    Private Sub chkLoop_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoop.CheckedChanged

        If chkLoop.Checked = False Then
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Looop = 0
        Else
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Looop = 1
        End If

    End Sub

    Private Sub scrlXOffset_Scroll(sender As Object, e As EventArgs) Handles scrlXOffset.ValueChanged

        lblXOffset.Text = "XOffset: " + CStr(scrlXOffset.Value)
        MapAnimation(scrlMapNum.Value).Anim(MapIndex).XOffset = scrlXOffset.Value

    End Sub

    Private Sub scrlYoffset_Scroll(sender As Object, e As EventArgs) Handles scrlYOffset.ValueChanged

        lblYOffset.Text = "YOffset: " + CStr(scrlYOffset.Value)
        MapAnimation(scrlMapNum.Value).Anim(MapIndex).YOffset = scrlYOffset.Value

    End Sub

    Private Sub chkTransport_CheckedChanged(sender As Object, e As EventArgs) Handles chkTransport.CheckedChanged

        If chkTransport.Checked = False Then
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Transport = 0
        Else
            MapAnimation(scrlMapNum.Value).Anim(MapIndex).Transport = 1
        End If

    End Sub

    Private Sub scrlWeatherType_Scroll(sender As Object, e As EventArgs) Handles scrlWeatherType.ValueChanged

        lblWeatherType.Text = "WeatherType: " + CStr(scrlWeatherType.Value)
        MapAnimation(scrlMapNum.Value).WeatherType = scrlWeatherType.Value

    End Sub

    ''' <summary>
    ''' Handles both Scroll and ValueChanged, so one user drag can run this twice; both runs write
    ''' the same value.
    ''' </summary>
    Private Sub scrlEarthType_Scroll(sender As Object, e As EventArgs) Handles scrlEarthType.ValueChanged, scrlEarthType.Scroll

        lblEarthType.Text = "EarthType: " + CStr(scrlEarthType.Value)
        MapAnimation(scrlMapNum.Value).EarthType = scrlEarthType.Value

    End Sub

    Private Sub scrlEarthSprite1_Scroll(sender As Object, e As EventArgs) Handles scrlEarthSprite1.ValueChanged

        lblEarthSprite1.Text = "EarthSprite1: " + CStr(scrlEarthSprite1.Value)
        MapAnimation(scrlMapNum.Value).EarthSprite1 = scrlEarthSprite1.Value

    End Sub

    Private Sub scrlEarthSprite2_Scroll(sender As Object, e As EventArgs) Handles scrlEarthSprite2.ValueChanged

        lblEarthSprite2.Text = "EarthSprite2: " + CStr(scrlEarthSprite2.Value)
        MapAnimation(scrlMapNum.Value).EarthSprite2 = scrlEarthSprite2.Value

    End Sub

    Private Sub scrlEarthSprite3_Scroll(sender As Object, e As EventArgs) Handles scrlEarthSprite3.ValueChanged

        lblEarthSprite3.Text = "EarthSprite3: " + CStr(scrlEarthSprite3.Value)
        MapAnimation(scrlMapNum.Value).EarthSprite3 = scrlEarthSprite3.Value

    End Sub

    Private Sub numWeatherSpeed_ValueChanged(sender As Object, e As EventArgs) Handles numWeatherSpeed.ValueChanged

        ' Weather and earth settings belong to the map record as a whole, not to an Anim entry, so
        ' MapIndex plays no part here.
        MapAnimation(scrlMapNum.Value).WeatherSpeed = numWeatherSpeed.Value

    End Sub

    Private Sub numWeatherRate_ValueChanged(sender As Object, e As EventArgs) Handles numWeatherRate.ValueChanged

        MapAnimation(scrlMapNum.Value).WeatherRate = numWeatherRate.Value

    End Sub

    Private Sub scrlSize_Scroll(sender As Object, e As ScrollEventArgs)

    End Sub

    Private Sub cmbSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSize.SelectedIndexChanged

        MapAnimation(scrlMapNum.Value).Anim(MapIndex).Size = cmbSize.SelectedIndex
        ' Other indices leave the boxes' Enabled state as it already was.
        If cmbSize.SelectedIndex = 0 Then
            numWidth.Enabled = True
            numHeight.Enabled = True
        End If
    End Sub

    Private Sub numWidth_ValueChanged(sender As Object, e As EventArgs) Handles numWidth.ValueChanged

        ' The Decimal value is stored into CustomSize.x through an implicit conversion, so a
        ' fractional value is converted to that field's type.
        MapAnimation(scrlMapNum.Value).Anim(MapIndex).CustomSize.x = numWidth.Value

    End Sub

    Private Sub numHeight_ValueChanged(sender As Object, e As EventArgs) Handles numHeight.ValueChanged

        MapAnimation(scrlMapNum.Value).Anim(MapIndex).CustomSize.y = numHeight.Value

    End Sub

    Private Sub cmbWorld_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbWorld.SelectedIndexChanged

        ' The window title shows the world name, but it is only rebuilt by scrlNum_Scroll, so it
        ' keeps the old name until the map or slot changes.
        MapAnimation(scrlMapNum.Value).World = cmbWorld.SelectedIndex

    End Sub
End Class
