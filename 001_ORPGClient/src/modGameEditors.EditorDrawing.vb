' Draws the editor previews into their SFML render textures and sets up the map editor's attribute
' panel. DrawFrames and EditorAnim_DrawAnim each clear a target, draw texture regions from a
' sprite sheet on a cell grid, and call Display so the new image shows. Both keep timing state
' between calls: Timer(16) for the frame preview, and AnimEditorTimer/AnimEditorFrame for each
' animation layer. They therefore only animate when called again and again, and showEditorPic is
' the entry point that does this for the frame and UI editors. ClearAttributeDialogue and
' DrawEditor_QuestBox read form controls and the shared Map, Quest, Shop and Item data, and change
' only the form controls and editor globals.
Option Explicit On

Imports System.Runtime.InteropServices
Imports SFML.Graphics
Imports SFML.System
Imports SFML.Window
Imports SFML.Audio
Imports System.Math
Imports Newtonsoft.Json
Imports System.Linq
Imports ORPGCore

Partial Module modGameEditors


#Region "Frames"

    ''' <summary>
    ''' Draws the frame set at Frames(EditorIndex) on one 320-pixel strip. The four 64x64 frames sit
    ''' side by side at x = 0, 64, 128 and 192, and an animated preview slot at x = 256 cycles
    ''' through them, driven by the thresholds Timer1..Timer4. Each source cell is found as (64 *
    ''' FrameN, 64 * LeftN), so FrameN picks the column of the sheet and LeftN picks the row.
    ''' </summary>
    Public Sub DrawFrames()
        Dim Sprite As Long
        Dim PaperSprite As Long

        ' Pic selects the body sheet in Tex_Player and Paperdoll selects the overlay in
        ' PaperDollGFX; a paperdoll value of 0 means no overlay.
        Sprite = Frames(EditorIndex).Pic
        PaperSprite = Frames(EditorIndex).Paperdoll

        ' With no body sprite nothing is cleared or displayed, so the target keeps whatever it
        ' showed before.
        If Sprite <= 0 Then Exit Sub

        'Clear Render Texture before set a new Value
        EditorFrames_Frames.Clear(ToSFMLColor(frmFrames.picFrames.BackColor))

        'Display Texture
        RenderTexture(Tex_Player(Sprite).body, 0, 0, (64 * Frames(EditorIndex).Frame1), (64 * Frames(EditorIndex).Left1), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
        ' The static frames share their row index LeftN with the paperdoll, so body and overlay
        ' stay aligned; only the column, FrameN or PFrameN, can differ.
        RenderTexture(Tex_Player(Sprite).body, 64, 0, (64 * Frames(EditorIndex).Frame2), (64 * Frames(EditorIndex).Left2), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
        RenderTexture(Tex_Player(Sprite).body, 128, 0, (64 * Frames(EditorIndex).Frame3), (64 * Frames(EditorIndex).Left3), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
        RenderTexture(Tex_Player(Sprite).body, 192, 0, (64 * Frames(EditorIndex).Frame4), (64 * Frames(EditorIndex).Left4), 64, 64, 64, 64, dfColor, EditorFrames_Frames)

        ' The overlay is drawn only when its index lies in 1..Max of the loaded paperdoll files,
        ' and the same check guards every paperdoll draw below.
        If PaperSprite > 0 And PaperSprite <= GraphicFiles(MyTexture.Paperdoll).Max Then
            RenderTexture(PaperDollGFX(PaperSprite), 0, 0, (64 * Frames(EditorIndex).PFrame1), (64 * Frames(EditorIndex).Left1), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            RenderTexture(PaperDollGFX(PaperSprite), 64, 0, (64 * Frames(EditorIndex).PFrame2), (64 * Frames(EditorIndex).Left2), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            RenderTexture(PaperDollGFX(PaperSprite), 128, 0, (64 * Frames(EditorIndex).PFrame3), (64 * Frames(EditorIndex).Left3), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            RenderTexture(PaperDollGFX(PaperSprite), 192, 0, (64 * Frames(EditorIndex).PFrame4), (64 * Frames(EditorIndex).Left4), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
        End If

        ' The preview clock moves 5 units per call rather than by real time, so the speed of the
        ' preview depends on how often this method is called.
        Timer(16) += 5

        ' Wrap-around: once the clock reaches Timer4 it resets to 0 and draws frame 1. For
        ' example, with Timer1..Timer4 = 20, 40, 60, 80, the calls that see 80 reset the clock,
        ' and frame 1 shows again until the clock reaches 20.
        If Timer(16) >= Frames(EditorIndex).Timer4 Then
            RenderTexture(Tex_Player(Sprite).body, 256, 0, (64 * Frames(EditorIndex).Frame1), (64 * Frames(EditorIndex).Left1), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            Timer(16) = 0
        End If

        ' The ranges below split the clock into [0, Timer1), [Timer1, Timer2), [Timer2, Timer3)
        ' and [Timer3, Timer4). With the example thresholds, a clock of 45 falls in the third
        ' range and shows frame 3. Thresholds that are not ascending leave some ranges empty.
        If Timer(16) < Frames(EditorIndex).Timer1 Then
            RenderTexture(Tex_Player(Sprite).body, 256, 0, (64 * Frames(EditorIndex).Frame1), (64 * Frames(EditorIndex).Left1), 64, 64, 64, 64, dfColor, EditorFrames_Frames)

            If PaperSprite > 0 And PaperSprite <= GraphicFiles(MyTexture.Paperdoll).Max Then
                RenderTexture(PaperDollGFX(PaperSprite), 256, 0, (64 * Frames(EditorIndex).PFrame1), (64 * Frames(EditorIndex).Left1), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            End If
        End If

        If Timer(16) < Frames(EditorIndex).Timer2 And Timer(16) >= Frames(EditorIndex).Timer1 Then
            RenderTexture(Tex_Player(Sprite).body, 256, 0, (64 * Frames(EditorIndex).Frame2), (64 * Frames(EditorIndex).Left2), 64, 64, 64, 64, dfColor, EditorFrames_Frames)

            If PaperSprite > 0 And PaperSprite <= GraphicFiles(MyTexture.Paperdoll).Max Then
                RenderTexture(PaperDollGFX(PaperSprite), 256, 0, (64 * Frames(EditorIndex).PFrame2), (64 * Frames(EditorIndex).Left2), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            End If
        End If

        If Timer(16) < Frames(EditorIndex).Timer3 And Timer(16) >= Frames(EditorIndex).Timer2 Then
            RenderTexture(Tex_Player(Sprite).body, 256, 0, (64 * Frames(EditorIndex).Frame3), (64 * Frames(EditorIndex).Left3), 64, 64, 64, 64, dfColor, EditorFrames_Frames)

            If PaperSprite > 0 And PaperSprite <= GraphicFiles(MyTexture.Paperdoll).Max Then
                RenderTexture(PaperDollGFX(PaperSprite), 256, 0, (64 * Frames(EditorIndex).PFrame3), (64 * Frames(EditorIndex).Left3), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            End If
        End If

        If Timer(16) < Frames(EditorIndex).Timer4 And Timer(16) >= Frames(EditorIndex).Timer3 Then
            RenderTexture(Tex_Player(Sprite).body, 256, 0, (64 * Frames(EditorIndex).Frame4), (64 * Frames(EditorIndex).Left4), 64, 64, 64, 64, dfColor, EditorFrames_Frames)

            If PaperSprite > 0 And PaperSprite <= GraphicFiles(MyTexture.Paperdoll).Max Then
                RenderTexture(PaperDollGFX(PaperSprite), 256, 0, (64 * Frames(EditorIndex).PFrame4), (64 * Frames(EditorIndex).Left4), 64, 64, 64, 64, dfColor, EditorFrames_Frames)
            End If
        End If

        'showPrograme
        EditorFrames_Frames.Display()
    End Sub

#End Region

#Region "Anim"

    ''' <summary>
    ''' Previews the two animation layers of the animation editor, each in its own render target,
    ''' using the values set on frmAnimation's scroll bars. A layer is redrawn only on the call
    ''' where its frame advances; between advances the last displayed image stays on screen.
    ''' </summary>
    Public Sub EditorAnim_DrawAnim()
        Dim I As Long
        Dim sprite As Long
        Dim looptime As Long
        Dim frameCount As Long
        Dim AnimNotPlayed As Boolean
        Dim width As Long
        Dim height As Long
        Dim FrameY As Long
        Dim FrameX As Long
        Dim EditorSize As newRECT = New newRECT With {
            .top = 0,
            .bottom = 192,
            .left = 0,
            .right = 192
        }
        Dim d3drect1 As newRECT
        Dim TempColor As SFML.Graphics.Color
        Dim AnimCenter As New Vector2(0, 0)
        Dim AnimVec As New Vector2(0, 0)

        ' Runs only while the animation editor is active (Editor = 6).
        If Editor <> 6 Then Exit Sub

        ' Index 0 is the lower layer (Anim1, the controls ending in 0 and txtColorL1), and index 1
        ' is the upper layer (Anim2, the controls ending in 1 and txtColorL2).
        For I = 0 To 1
            If I = 1 Then
                sprite = frmAnimation.scrlSprite1.Value
            Else
                sprite = frmAnimation.scrlSprite0.Value
            End If

            ' A layer whose sprite is 0 or beyond the loaded animation files is skipped, and its
            ' timer and frame are left as they are.
            If sprite <= 0 Or sprite > GraphicFiles(MyTexture.animation).Max Then Continue For

            If I = 1 Then
                looptime = frmAnimation.scrlLoopTime1.Value
                frameCount = frmAnimation.scrlFrameCount1.Value
                AnimVec = New Vector2(frmAnimation.scrlXOffSet1.Value, frmAnimation.scrlYOffSet1.Value)
            Else
                looptime = frmAnimation.scrlLoopTime0.Value
                frameCount = frmAnimation.scrlFrameCount0.Value
                ' Layer 0 stores its offset in AnimCenter and layer 1 stores its offset in
                ' AnimVec, so each layer draws at its own position.
                AnimCenter = New Vector2(frmAnimation.scrlXOffSet0.Value, frmAnimation.scrlYOffSet0.Value)
            End If

            'Check if it's time to update the frame
            AnimNotPlayed = False

            ' The frame advances once at least looptime milliseconds have passed since the layer's
            ' last advance.
            If (AnimEditorTimer(I) + looptime <= GetTickCount()) Then
                ' Frames count from 1 and wrap back to 1 after frameCount. With frameCount 0 the
                ' test is always true, so the frame stays at 1.
                If AnimEditorFrame(I) >= frameCount Then

                    AnimEditorFrame(I) = 1
                Else
                    AnimEditorFrame(I) = AnimEditorFrame(I) + 1
                End If

                AnimEditorTimer(I) = GetTickCount()

                AnimNotPlayed = True
            End If

            If AnimNotPlayed Then

                ' This test passes when either layer has a frame count above zero, not only the
                ' current layer.
                If frmAnimation.scrlFrameCount0.Value > 0 Or frmAnimation.scrlFrameCount1.Value > 0 Then
                    ' Animation sheets use 192x192 cells, five per row. For example, frame 7 gives
                    ' FrameY = 192 * (6 \ 5) = 192 and FrameX = 192 * (6 Mod 5) = 192, which is
                    ' the second cell of the second row.
                    width = 192
                    height = 192

                    'Calculate the Y
                    FrameY = height * ((AnimEditorFrame(I) - 1) \ 5)

                    'Calculate the X
                    FrameX = width * ((AnimEditorFrame(I) - 1) Mod 5)

                    If I = 1 Then
                        TempColor = ConvStringToRGBA(frmAnimation.txtColorL2.Text)
                        EditorAnimation_Anim2.Clear(ToSFMLColor(frmAnimation.picSprite1.BackColor))

                        ' The first player body is drawn first as a half-transparent reference
                        ' figure at (64, 47), which is the 192x192 box centred and raised 17
                        ' pixels, so the animation can be placed against it. The animation is then
                        ' drawn over it, tinted by the colour typed into the text box.
                        RenderTexture(Tex_Player(1).body, width / 2 - 32, height / 2 - 32 - 17, 0, 0, 64, 64, 64, 64, ColorRGBA(255, 255, 255, 100), EditorAnimation_Anim2)
                        RenderTexture(AnimationsGFX(sprite), AnimVec.x, AnimVec.y, FrameX, FrameY, width, height, width, height, TempColor, EditorAnimation_Anim2)

                        EditorAnimation_Anim2.Display()
                    Else
                        TempColor = ConvStringToRGBA(frmAnimation.txtColorL1.Text)
                        EditorAnimation_Anim1.Clear(ToSFMLColor(frmAnimation.picSprite0.BackColor))

                        RenderTexture(Tex_Player(1).body, width / 2 - 32, height / 2 - 32 - 17, 0, 0, 64, 64, 64, 64, ColorRGBA(255, 255, 255, 100), EditorAnimation_Anim1)
                        RenderTexture(AnimationsGFX(sprite), AnimCenter.x, AnimCenter.y, FrameX, FrameY, width, height, width, height, TempColor, EditorAnimation_Anim1)

                        EditorAnimation_Anim1.Display()
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region "Picture"

    ''' <summary>
    ''' Redraws the previews of whichever frame or UI editor windows are currently visible; it must
    ''' be called repeatedly for DrawFrames to animate.
    ''' </summary>
    Public Sub showEditorPic()

        If frmFrames.Visible = True Then
            DrawFrames()
        End If

        If frmEditor_UI.Visible = True Then
            drawGUIPic()
        End If
    End Sub

#End Region

#Region "Map Editor"

    ''' <summary>
    ''' Resets the map editor's attribute controls and then enables only those that the chosen
    ''' attribute uses. The attribute is matched by comparing Attribute with the captions of the
    ''' option buttons.
    ''' </summary>
    Public Sub ClearAttributeDialogue(Optional ByVal Attribute As String = "Blocked")
        ' Runs only while the map editor is active (Editor = 12).
        If Editor <> 12 Then Exit Sub

        If frmMap.Visible Then
            With frmMap
                .scrlAttributes.Value = 0
                .scrlAttributes.Maximum = 0
                .lblAttributes.Text = "Unknow"
                .numAttributes.Value = 0
                .txtAttributes.Text = ""
                ' Both combo boxes are emptied first, so the lists filled below never build up
                ' across repeated calls.
                .cmbAttributes.Items.Clear()
                .cmbAttributes2.Items.Clear()

                .scrlAttributes.Enabled = False
                .lblAttributes.Enabled = False
                .cmbAttributes.Enabled = False
                .numAttributes.Enabled = False
                .txtAttributes.Enabled = False
                .txtAttributes2.Enabled = False
                .cmbAttributes2.Enabled = False
                ' Sets updateMapAttributes so that the attribute display is refreshed.
                updateMapAttributes = True

                ' Select Case takes the first caption that equals Attribute. Captions with no case
                ' here leave every control disabled.
                Select Case Attribute
                    Case .optBlocked.Text, .optRestriction.Text, .optPvPFree.Text, .optBank.Text
                        ' Do nothing

                    Case .optKey.Text
                        .numAttributes.Enabled = True
                        .scrlAttributes.Enabled = True
                        .lblAttributes.Enabled = True
                        .lblAttributes.Text = "Item: None"
                        .scrlAttributes.Maximum = 2000

                    Case .optResource.Text
                        .scrlAttributes.Enabled = True
                        .lblAttributes.Enabled = True
                        .numAttributes.Enabled = True
                        .lblAttributes.Text = "Resource: 0"
                        .scrlAttributes.Maximum = 100

                    Case .optCondition.Text
                        .scrlAttributes.Enabled = True
                        .lblAttributes.Enabled = True
                        .cmbAttributes.Enabled = True
                        .cmbAttributes.Items.Add("No-Block")
                        .cmbAttributes.Items.Add("Blocked")
                        .cmbAttributes.Items.Add("Click")
                        .scrlAttributes.Maximum = 500

                    Case .optNPCSpawn.Text
                        Dim i As Integer

                        ' Lists all 50 NPC slots of the current map. A slot holds an index into
                        ' Npc, and 0 marks an empty slot. Combo index k therefore stands for slot
                        ' k + 1.
                        For i = 1 To 50
                            If Map.Npc(i) > 0 Then
                                .cmbAttributes.Items.Add(i & ": " & Npc(Map.Npc(i)).Name)
                            Else
                                .cmbAttributes.Items.Add(i & ": No Npc")
                            End If
                        Next
                        .cmbAttributes2.Items.Add("DIR_UP")
                        .cmbAttributes2.Items.Add("DIR_DOWN")
                        .cmbAttributes2.Items.Add("DIR_LEFT")
                        .cmbAttributes2.Items.Add("DIR_RIGHT")

                        .cmbAttributes.Enabled = True
                        .cmbAttributes2.Enabled = True

                        ' Preselects the first entry, which is slot 1.
                        .cmbAttributes.SelectedIndex = 0

                    Case .optShop.Text
                        Dim I As Integer

                        ' Shop and item lists start at 1, so combo index k stands for shop or item
                        ' k + 1. Each Case block has its own scope, which is why the loop variable
                        ' can be declared again.
                        For I = 1 To 255
                            .cmbAttributes.Items.Add(I & ": " & Shop(I).Name)
                        Next
                        .cmbAttributes.Enabled = True

                    Case .optSlide.Text
                        .cmbAttributes.Items.Add("DIR_UP")
                        .cmbAttributes.Items.Add("DIR_DOWN")
                        .cmbAttributes.Items.Add("DIR_LEFT")
                        .cmbAttributes.Items.Add("DIR_RIGHT")
                        .cmbAttributes.Enabled = True

                    Case .optSound.Text
                        .numAttributes.Enabled = True
                        .txtAttributes.Enabled = True

                    Case .optTrap.Text
                        .numAttributes.Enabled = True

                    Case .optItem.Text
                        Dim I As Integer
                        For I = 1 To 2000
                            .cmbAttributes.Items.Add(I & ": " & Item(I).Name)
                        Next
                        .cmbAttributes.Enabled = True
                        .numAttributes.Enabled = True

                    Case .optHeal.Text
                        .cmbAttributes.Items.Add("HP")
                        .cmbAttributes.Items.Add("MP")
                        .cmbAttributes.Enabled = True
                        .numAttributes.Enabled = True

                    Case .optLight.Text
                        .scrlAttributes.Enabled = True
                        .scrlAttributes.Maximum = 255
                        .lblAttributes.Enabled = True
                        .txtAttributes.Enabled = True
                    Case .optObject.Text
                        .cmbAttributes.Items.Add("Client-Only")
                        .cmbAttributes.Items.Add("Server-Side")
                        .cmbAttributes2.Items.Add("DIR_UP")
                        .cmbAttributes2.Items.Add("DIR_DOWN")
                        .cmbAttributes2.Items.Add("DIR_LEFT")
                        .cmbAttributes2.Items.Add("DIR_RIGHT")
                        .cmbAttributes2.Items.Add("CENTER")

                        .cmbAttributes.Enabled = True
                        .cmbAttributes2.Enabled = True
                        .scrlAttributes.Enabled = True
                        .lblAttributes.Enabled = True
                        .lblAttributes.Text = "#0 -"

                    Case .optEnvinroment.Text
                        .scrlAttributes.Maximum = 255
                        .scrlAttributes.Enabled = True
                        .lblAttributes.Enabled = True
                        .lblAttributes.Text = "#0"

                    Case .optWarp.Text
                        .txtAttributes.Enabled = True
                        .scrlAttributes.Enabled = True
                        .scrlAttributes.Maximum = 255
                        .lblAttributes.Enabled = True
                        .lblAttributes.Text = "Map #0"

                    Case .optDialogue.Text
                        .txtAttributes.Enabled = True
                    Case .optOX.Text
                        .cmbAttributes.Enabled = True
                        .cmbAttributes.Items.Add("O")
                        .cmbAttributes.Items.Add("X")
                    Case .rdbNpcSprite.Text
                        .scrlAttributes.Enabled = True
                        ' The scroll bar's upper limit follows the number of loaded NPC sprite
                        ' files.
                        .scrlAttributes.Maximum = GraphicFiles(MyTexture.npc).Max
                        .lblAttributes.Enabled = True
                        .txtAttributes.Enabled = True
                End Select

                ' Records the chosen attribute and zeroes the values it will carry, so nothing
                ' from the previously chosen attribute is kept.
                SelectAttribute = Attribute
                MapEditorData.Data1 = 0
                MapEditorData.Data2 = 0
                MapEditorData.Data3 = 0
                MapEditorData.Data4 = ""

                .pnlAttributes.Visible = True
                .fraTopoDrill.Visible = False
            End With
        End If

        ' This reset runs whether or not the map form is visible.
        MapEditorData = Nothing
    End Sub

#End Region

#Region "Quests"

    ''' <summary>
    ''' Draws the dialogue preview of the selected quest task. It shows the task image, an optional
    ''' target marker, the faceset of the chosen speaker and placeholder text. If there is no valid
    ''' task or faceset, it falls back to a plain frame.
    ''' </summary>
    Public Sub DrawEditor_QuestBox()
        Dim ICO As Integer
        Dim sprite As Integer, desk As Integer, row As Integer, column As Integer
        Dim j As Integer
        Dim iVec As New Vector2(0, 0)
        Dim nSpriteSize As Integer
        Dim fSet As Integer

        ' Tasks are numbered 1..10, and any other scroll value skips straight to the fallback
        ' drawing.
        j = frmQuest.scrlTotalTasks.Value
        If Not (j <= 0 Or j > 10) Then

            nSpriteSize = 204

            ICO = Quest(EditorIndex).Task(j).Image
            iVec = Quest(EditorIndex).Task(j).ImageVec

            ' By default the task image is a cell on a 14-column grid. For example, Image 17 gives
            ' row 1, column 2.
            row = (ICO - 1) \ 14
            column = (ICO - 1) Mod 14

            ' j is reused here for the speaker's sprite. When neither dialogue option is checked
            ' it keeps the task number, and only that value is checked against the faceset count.
            If frmQuest.optDialog.Checked Then
                j = Quest(EditorIndex).Task(j).Sprite(0)
            ElseIf frmQuest.optDialog2.Checked Then
                j = Quest(EditorIndex).Task(j).Sprite(1)
            End If

            ' fSet is read again from the task. Sprite(0) is used when optDialog is checked, and
            ' Sprite(1) otherwise.
            If j <= GraphicFiles(MyTexture.Faceset).Max Then
                If frmQuest.optDialog.Checked Then
                    fSet = Quest(EditorIndex).Task(frmQuest.scrlTotalTasks.Value).Sprite(0)
                Else
                    fSet = Quest(EditorIndex).Task(frmQuest.scrlTotalTasks.Value).Sprite(1)
                End If

                If Not (fSet <= 0 Or fSet > GraphicFiles(MyTexture.Faceset).Max) Then
                    EditorQuest_Box.Clear(getColor.Black)
                    ' Use-type tasks show an item icon instead. It is taken from a 5-column grid
                    ' of 96x96 cells, so Image 17 gives row 3, column 1.
                    If Quest(EditorIndex).Task(frmQuest.scrlTotalTasks.Value).Order = QuestTaskType.use Then
                        row = (ICO - 1) \ 5
                        column = (ICO - 1) Mod 5
                        RenderTexture(tex_UI(FileUI.Item).graphic.texture, 330, 0, 96 * column, 96 * row, 96, 96, 96, 96, dfColor, EditorQuest_Box)
                    Else
                        ' For other task types the image comes from the Nvl UI texture, using
                        ' 204-pixel cells chosen by the 14-column row and column.
                        RenderTexture(tex_UI(FileUI.Nvl).graphic.texture, 330, 0, nSpriteSize * column, nSpriteSize * row, 170, 112, nSpriteSize + 11, nSpriteSize, dfColor, EditorQuest_Box)


                        If Not IsNothing(iVec) Then

                            ' The target marker is drawn only when both coordinates are positive,
                            ' so (0, 0) or any negative coordinate means no marker.
                            If iVec.x > 0 And iVec.y > 0 Then
                                RenderTexture(tex_Target(1), 313 + iVec.x, iVec.y - 16 + 4, 0, 0, 66, 32, 66, 32, dfColor, EditorQuest_Box)
                            End If

                        End If
                    End If
                    ' The faceset is drawn last, at (-10, -50), so it lies over the image,
                    ' followed by the placeholder text.
                    DrawFaceset(fSet, New Vector2(-10, -50), EditorQuest_Box)
                    DrawFonte("@@@", dfColor, 85, 0, 0, EditorQuest_Box, False, 1, 15, 400, 1.0F)

                    EditorQuest_Box.Display()
                    Exit Sub
                End If
            End If
        End If

        ' Fallback drawing. When the task number was out of range, nSpriteSize, row and column are
        ' still 0, and the x position depends on whatever j holds at this point.
        EditorQuest_Box.Clear(getColor.Black)

        RenderTexture(tex_UI(FileUI.Nvl).graphic.texture, j + 330, 0, nSpriteSize * column, nSpriteSize * row, 170, 112, nSpriteSize + 11, nSpriteSize, dfColor, EditorQuest_Box)

        EditorQuest_Box.Display()
    End Sub

#End Region

End Module
