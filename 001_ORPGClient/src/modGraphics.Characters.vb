' Draws the character-related graphics: the three-slot character-select preview, player
' projectiles, footstep marks and floating number text. Body, head, hair and up to 16 equipment
' layers are stacked per slot. Projectiles pick one of several texture layouts from their size and
' direction. Four helper functions turn an elapsed time into a frame index by checking it against
' the Timer1..Timer4 thresholds in Frames. Animation progress lives in shared state that these
' routines read and reset as they draw: CharSelecTimer, each projectile's Timer, and each Number's
' Scroll and Created. Because Scroll grows once per call, how fast numbers drift depends on how
' often DrawNumber runs.
Imports SFML.Window
Imports SFML.Graphics
Imports SFML.System
Imports irrKlang
Imports DX = SlimDX
Imports D3D = SlimDX.Direct3D9

Partial Module modGraphics
#Region "Render"

    ''' <summary>
    ''' Clears MinimapGFX and draws an untextured sprite into it. Then it draws three shapes on
    ''' GameWindow: a 75-radius circle, a small red marker centred on GlobalX/GlobalY, and a
    ''' 20-radius circle whose fill shows whether the marker touches it.
    ''' </summary>
    Sub CreateCircle()
        Dim Blind As New Sprite
        MinimapGFX.Clear(getColor.Black)

        ' Lighting's
        Dim light As New Sprite
        light.Scale = New Vector2f(0.6F, 0.6F)
        light.Position = New Vector2f(0, 0)
        MinimapGFX.Draw(light)
        ' Display finishes the off-screen MinimapGFX target, so what was drawn into it after Clear
        ' becomes its visible content.
        MinimapGFX.Display()

        Dim view As New CircleShape(75.0F)
        view.OutlineColor = getColor.Red
        view.Position = New Vector2f(1, 1)
        GameWindow.Draw(view)

        Dim light2 As New CircleShape(20.0F)
        light2.Position = New Vector2f(305, 25)

        Dim light3 As New CircleShape(2.0F)
        ' SFML places a circle by the top-left of its bounding box, so subtracting the radius
        ' centres the 2-pixel marker on GlobalX, GlobalY.
        light3.Position = New Vector2f((GlobalX - light3.Radius), (GlobalY - light3.Radius))
        light3.FillColor = getColor.Red
        GameWindow.Draw(light3)

        Dim x1 As Integer
        Dim y1 As Integer
        If light2.Position.X > light3.Position.X Then
            x1 = light2.Position.X - light3.Position.X
        Else
            x1 = light2.Position.X - light3.Position.X
        End If

        If light2.Position.Y > light3.Position.Y Then
            y1 = light2.Position.Y - light3.Position.Y
        Else
            y1 = light2.Position.Y - light3.Position.Y
        End If

        ' This is the distance between the two Position points, and squaring makes the sign of x1
        ' and y1 irrelevant. Example: GlobalX=310, GlobalY=30 puts the marker at (308,28), so
        ' x1=-3, y1=-3 and the distance is about 4.24.
        Dim sum As Double = Math.Sqrt(x1 * x1 + y1 * y1)

        ' The circles are treated as touching when the distance is below 20+2=22; in the example
        ' above, 4.24 < 22 gives a dfColor fill.
        If sum < light2.Radius + light3.Radius Then
            light2.FillColor = dfColor
        Else
            light2.FillColor = getColor.Black
        End If
        GameWindow.Draw(light2)

    End Sub

    ''' <summary>
    ''' IIf evaluates both GetText calls, then keeps text 498 by day and 499 otherwise; the result,
    ''' followed by ServerTime, is right-aligned against X+161 at row Y+144.
    ''' </summary>
    Sub Draw_ServerHour(X As Integer, Y As Integer)
        Dim message As String = String.Format("{0} {1}", IIf((DayTime), GetText(498), GetText(499)), ServerTime)
        DrawFonte(message, dfColor, rightAlign(message, X + 161, 1), Y + (128 + 16), 0, GameWindow)
    End Sub

    ''' <summary>
    ''' Draws up to three saved characters side by side on the select screen. Only the SelectedChar
    ''' slot is opaque and animated; the other slots are faded and show a still frame.
    ''' </summary>
    Sub DrawCharacters(X As Integer, Y As Integer)
        Dim Sprite As Integer, Alpha As Integer, Anim As Integer, Hair As Integer, HairColor As SFML.Graphics.Color, Style As Byte
        Dim PaperXS As Integer, PaperYS As Integer
        Dim PaperX As UInt16, PaperY As UInt16, PaperW As UInt16, PaperH As UInt16, TotalSheets As UInt16, AnimFrames As Integer

        ' CharSelecTimer is not advanced here; it is only wrapped back to 0 once it has passed
        ' 1000.
        If CharSelecTimer > 1000 Then CharSelecTimer = 0

        ' Maps time to a walk frame in a 1-2-3-2-1 cycle of 200 ms steps: 0–199→1, 200–399→2,
        ' 400–599→3, 600–799→2, 800–999→1. The last step also resets the timer, so the cycle
        ' restarts.
        If CharSelecTimer < 200 Then Anim = 1
        If CharSelecTimer < 400 And CharSelecTimer >= 200 Then Anim = 2
        If CharSelecTimer < 600 And CharSelecTimer >= 400 Then Anim = 3
        If CharSelecTimer < 800 And CharSelecTimer >= 600 Then Anim = 2
        If CharSelecTimer < 1000 And CharSelecTimer >= 800 Then
            Anim = 1
            CharSelecTimer = 0
        End If

        ' Slot i is drawn at X-84+i*117, so slots 1, 2 and 3 land at X+33, X+150 and X+267.
        Dim i As Integer = 1
        Do
            Sprite = CharData(i).Sprite
            Hair = CharData(i).Hair
            HairColor = CharData(i).HairTint
            Style = CharData(i).Classes
            ' A slot whose sprite is 0 or above the sprite file count is treated as empty and
            ' skipped entirely.
            If Sprite > 0 And Sprite <= GraphicFiles(2).Max Then
                ' Characters that are not selected are drawn at alpha 180 (about 70% opaque).
                If i = SelectedChar Then Alpha = 255 Else Alpha = 180
                ' The source column is 64+AnimFrames. For the selected character, Anim 1, 2 and 3
                ' give x=64, 128 and 192. For every other character, -64 gives x=0, a fixed frame.
                If i = SelectedChar Then AnimFrames = (64 * (Anim - 1)) Else AnimFrames = -64

            ' Draw Paperdoll chosen 
                Dim j As Integer = 1
                ' j runs from 1 to 16 and is both the layer order and the paperdoll slot. Body and
                ' head are drawn when j equals PaperdollList(1).Body or .Head, so they sit between
                ' equipment layers in that order.
                Do
                    If PaperdollList(1).Body = j Then

                        Dim TintColor As Color
                        ' For classes 1 and 3, the body colour channels come from TransparentColor
                        ' instead of the hair tint; alpha always comes from Alpha.
                        If Style = 1 Or Style = 3 Then TintColor = TransparentColor Else TintColor = HairColor

                        RenderTexture(Tex_Player(Sprite).body, X - 84 + (i * 117), Y + 72, 0 + (64 + AnimFrames), 0, 64, 64, 64, 64, ColorRGBA(TintColor.R, TintColor.G, TintColor.B, Alpha), GameWindow)
                    End If

                    If j = PaperdollList(1).Head Then
                        Dim CharaSprite As New CharacterSprite(0)

                        ' GetCharacterPos combines the 64x64 frame size, the slot's screen
                        ' position and the current source column to place the head over the body
                        ' frame.
                        CharaSprite.DrawHead(Sprite, CharaSprite.GetCharacterPos(New Vector2(64, 64), (New Vector2(X - 84 + (i * 117), Y + 72)), (New Vector2(64 + AnimFrames, 0)), 0), ColorRGBA(255, 255, 255, Alpha))
                        ' Hair is drawn one pixel lower than the body. For the selected character
                        ' it drops one more pixel on Anim 1 and 3, moving with the walk cycle.
                        If CanDrawHair(CharData(i).Classes, CharData(i).notHair) Then CharaSprite.DrawHair(CharData(i).Hair, GetPlayerRaceByClass(CharData(i).Classes), CharaSprite.GetCharacterPos(New Vector2(64, 64), (New Vector2(X - 84 + (i * 117), CInt(Y + 73 + IIf((Anim = 1 Or Anim = 3) AndAlso i = SelectedChar, 1, 0)))), New Vector2(0, 0), 0), ColorRGBA(HairColor.R, HairColor.G, HairColor.B, Alpha), True, Sprite, True)

                        CharaSprite = Nothing
                    End If

                    ' Looks up the item worn in paperdoll slot j for character i; 0 or an id
                    ' beyond the file count draws nothing.
                    Dim ItemNum As UInt16 = GetPaperdollItem(i, PaperdollList(1).Item(j), True)

                    If ItemNum > 0 And ItemNum <= GraphicFiles(7).Max Then
                        If Not IsNothing(PaperDollGFX(ItemNum)) Then
                            TotalSheets = (PaperDollGFX(ItemNum).Size.X / 64)

                            ' Items in slots 1, 3 and 8 always use the fixed frame at source
                            ' (0,64) instead of the walk column. For the selected character they
                            ' drop 1 pixel except when Anim is 2; for every other character Add is
                            ' 0.
                            If PaperdollList(1).Item(j) = 3 Or PaperdollList(1).Item(j) = 1 Or PaperdollList(1).Item(j) = 8 Then
                                Dim Add As Object = IIf(Anim - 1 = 1, 0, 1)
                                If i <> SelectedChar Then Add = 0

                                RenderTexture(PaperDollGFX(ItemNum), X - 84 + (i * 117), (Y + 72) + Add, 0, 64, 64, 64, 64, 64, ColorRGBA(255, 255, 255, Alpha), GameWindow)
                            Else
                                ' Every other item uses the same source column as the body, so it
                                ' animates in step with it.
                                RenderTexture(PaperDollGFX(ItemNum), X - 84 + (i * 117), Y + 72, 64 + AnimFrames, 0, 64, 64, 64, 64, ColorRGBA(255, 255, 255, Alpha), GameWindow)
                            End If
                        End If
                    End If

                    j = j + 1
                Loop Until j > 16
            End If

            i += 1
        Loop Until i > 3
    End Sub

    ''' <summary>
    ''' Draws one of a player's projectiles at its tile. The call stops early on an invalid player
    ''' or slot, an off-map tile or an unknown picture. A NullReferenceException from missing data
    ''' or textures is caught, so that frame is simply not drawn.
    ''' </summary>
    Sub DrawProjectil(ByVal Index As Integer, ByVal playerProjectil As Byte)

        Try
            If NotValid(Index, MAX_PLAYERS) Then Exit Sub
            If NotValid(playerProjectil, 5) Then Exit Sub

            Dim x As Integer = Player(Index).ProjecTil(playerProjectil).X,
                y As Integer = Player(Index).ProjecTil(playerProjectil).Y

            Dim combo As Integer = Player(Index).ProjecTil(playerProjectil).Combo

            Dim PicNum As Integer
            ' A player-wide ProjectilSkin overrides the picture of the projectile's own type.
            If Player(Index).ProjectilSkin > 0 Then
                PicNum = Projectil(Player(Index).ProjectilSkin).Pic
            Else
                PicNum = Projectil(Player(Index).ProjecTil(playerProjectil).Num).Pic
            End If

            If x > Map.MaxX Or y > Map.MaxY Or x < 0 Or y < 0 Then Exit Sub
            If NotValid(PicNum, GraphicFiles(21).Max) Then Exit Sub

            ' Directions set the rotation: 0 → 0°, 1 → 180°, 2 → -90°, 3 → 90°. Directions 1, 2
            ' and 3 also shift the tile by one in x and/or y.
            Dim Degrees As Integer
            Select Case Player(Index).ProjecTil(playerProjectil).Direction
                Case 1
                    x = x + 1
                    y = y + 1
                    Degrees = 180
                Case 0
                    Degrees = 0
                Case 2
                    y = y + 1
                    Degrees = -90
                Case 3
                    x = x + 1
                    Degrees = 90
            End Select

            Dim Imagex(5) As Integer
            Dim Imagey(5) As Integer

            ' Picture 999 draws a sword-swing style sequence from PaperDollGFX(21): five positions
            ' around the tile, each with its own rotation.
            If PicNum = 999 Then

                Dim weaponPic As Long = Item(Player(Index).GetEquipmentId(Equipment.Weapon)).Paperdoll.sprite
                If weaponPic = 0 Or weaponPic < 0 Then weaponPic = 1
                Degrees = 0
                Dim reloj As Long = GetTickCount - Player(Index).ProjecTil(playerProjectil).Timer

                ' Where the earlier step added 1 to x or y, this block subtracts it again. All
                ' four directions therefore use the projectile's own tile as the base, and the
                ' five pixel offsets are identical in every case.
                Select Case Player(Index).ProjecTil(playerProjectil).Direction
                    Case 1
                        Imagex(1) = ConvertMapX(((x - 1) * 32)) + 61
                        Imagex(2) = ConvertMapX(((x - 1) * 32)) - 18
                        Imagex(3) = ConvertMapX(((x - 1) * 32)) - 29
                        Imagex(4) = ConvertMapX(((x - 1) * 32)) + 50
                        Imagex(5) = ConvertMapX(((x - 1) * 32)) + 61
                        Imagey(1) = ConvertMapY(((y - 1) * 32)) - 17
                        Imagey(2) = ConvertMapY(((y - 1) * 32)) - 30
                        Imagey(3) = ConvertMapY(((y - 1) * 32)) + 49
                        Imagey(4) = ConvertMapY(((y - 1) * 32)) + 62
                        Imagey(5) = ConvertMapY(((y - 1) * 32)) - 17
                    Case 0
                        Imagex(1) = ConvertMapX(x * 32) + 61
                        Imagex(2) = ConvertMapX(x * 32) - 18
                        Imagex(3) = ConvertMapX(x * 32) - 29
                        Imagex(4) = ConvertMapX(x * 32) + 50
                        Imagex(5) = ConvertMapX(x * 32) + 61
                        Imagey(1) = ConvertMapY(y * 32) - 17
                        Imagey(2) = ConvertMapY(y * 32) - 30
                        Imagey(3) = ConvertMapY(y * 32) + 49
                        Imagey(4) = ConvertMapY(y * 32) + 62
                        Imagey(5) = ConvertMapY(y * 32) - 17
                    Case 2
                        Imagex(1) = ConvertMapX(x * 32) + 61
                        Imagex(2) = ConvertMapX(x * 32) - 18
                        Imagex(3) = ConvertMapX(x * 32) - 29
                        Imagex(4) = ConvertMapX(x * 32) + 50
                        Imagex(5) = ConvertMapX(x * 32) + 61
                        Imagey(1) = ConvertMapY(((y - 1) * 32)) - 17
                        Imagey(2) = ConvertMapY(((y - 1) * 32)) - 30
                        Imagey(3) = ConvertMapY(((y - 1) * 32)) + 49
                        Imagey(4) = ConvertMapY(((y - 1) * 32)) + 62
                        Imagey(5) = ConvertMapY(((y - 1) * 32)) - 17
                    Case 3
                        Imagex(1) = ConvertMapX(((x - 1) * 32)) + 61
                        Imagex(2) = ConvertMapX(((x - 1) * 32)) - 18
                        Imagex(3) = ConvertMapX(((x - 1) * 32)) - 29
                        Imagex(4) = ConvertMapX(((x - 1) * 32)) + 50
                        Imagex(5) = ConvertMapX(((x - 1) * 32)) + 61
                        Imagey(1) = ConvertMapY(y * 32) - 17
                        Imagey(2) = ConvertMapY(y * 32) - 30
                        Imagey(3) = ConvertMapY(y * 32) + 49
                        Imagey(4) = ConvertMapY(y * 32) + 62
                        Imagey(5) = ConvertMapY(y * 32) - 17
                End Select

                ' The time since Timer picks the position: under 150 ms uses point 1 at 90°,
                ' 150–249 point 2 at Degrees (0 here), 250–349 point 3 at -90°, and 350–449 point
                ' 4 at -180°. From 500 ms it uses point 5 and restarts Timer.
                If reloj < 150 Then RenderTexture(PaperDollGFX(21), Imagex(1), Imagey(1), -15, 0, 64, 64, 64, 64, dfColor, GameWindow, 90)
                If reloj < 250 And reloj >= 150 Then RenderTexture(PaperDollGFX(21), Imagex(2), Imagey(2), -15, 0, 64, 64, 64, 64, dfColor, GameWindow, Degrees)
                If reloj < 350 And reloj >= 250 Then RenderTexture(PaperDollGFX(21), Imagex(3), Imagey(3), -15, 0, 64, 64, 64, 64, dfColor, GameWindow, -90)
                If reloj < 450 And reloj >= 350 Then RenderTexture(PaperDollGFX(21), Imagex(4), Imagey(4), -15, 0, 64, 64, 64, 64, dfColor, GameWindow, -180)
                If reloj >= 500 Then
                    RenderTexture(PaperDollGFX(21), Imagex(5), Imagey(5), -15, 0, 64, 64, 64, 64, dfColor, GameWindow, 90)
                    Player(Index).ProjecTil(playerProjectil).Timer = 0
                    Player(Index).ProjecTil(playerProjectil).Timer = GetTickCount()
                End If

            End If

            ' This test checks the local player's class (MyIndex), not the owner's. Archer picture
            ' 14 is shifted by Selected.
            If CompareClass(MyIndex, PlayerClass.Archer) And PicNum = 14 Then
                PicNum = PicNum + Selected
            End If

            ' The texture size chooses the layout. A strip wider than 32 pixels and exactly 32
            ' tall is animated in 32x32 frames. A texture taller than 32 pixels is one 64x64 image
            ' with offsets per direction. Anything else is a single 32x32 frame.
            If Tex_Projectil(PicNum).Size.X > 32 And Tex_Projectil(PicNum).Size.Y = 32 Then

                Dim reloj2 As Long = GetTickCount - Player(Index).ProjecTil(playerProjectil).Timer

                ' Frames cycle through columns 0, 32, 64, 32 at 100 ms each; at 400 ms Timer is
                ' set to now and the cycle starts again.
                If reloj2 < 100 Then RenderTexture(Tex_Projectil(PicNum), ConvertMapX(x * 32), ConvertMapY(y * 32) - 15, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, Degrees)
                If reloj2 < 200 And reloj2 >= 100 Then RenderTexture(Tex_Projectil(PicNum), ConvertMapX(x * 32), ConvertMapY(y * 32) - 15, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, Degrees)
                If reloj2 < 300 And reloj2 >= 200 Then RenderTexture(Tex_Projectil(PicNum), ConvertMapX(x * 32), ConvertMapY(y * 32) - 15, 64, 0, 32, 32, 32, 32, dfColor, GameWindow, Degrees)
                If reloj2 < 400 And reloj2 >= 300 Then RenderTexture(Tex_Projectil(PicNum), ConvertMapX(x * 32), ConvertMapY(y * 32) - 15, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, Degrees)
                If reloj2 >= 400 Then
                    Player(Index).ProjecTil(playerProjectil).Timer = 0
                    Player(Index).ProjecTil(playerProjectil).Timer = GetTickCount()
                End If


            ElseIf Tex_Projectil(PicNum).Size.Y > 32 Then

                Dim posX As Integer
                Dim posY As Integer

                Select Case Player(Index).ProjecTil(playerProjectil).Direction
                    Case 0
                        posX = ConvertMapX((x * 32)) - 16
                        posY = ConvertMapY((y * 32)) - 33
                    Case 1
                        posX = ConvertMapX((x * 32)) + 17
                        posY = ConvertMapY((y * 32)) + 4
                    Case 2
                        posX = ConvertMapX((x * 32)) - 12
                        posY = ConvertMapY((y * 32)) + 2
                    Case 3
                        posX = ConvertMapX((x * 32)) + 20
                        posY = ConvertMapY((y * 32)) - 30
                End Select

                RenderTexture(Tex_Projectil(PicNum), posX, posY, 0, 0, 64, 64, 64, 64, dfColor, GameWindow, Degrees)
            Else
                ' Column 0 of the texture is used, drawn 15 pixels above the tile like the strip
                ' frames.
                DrawMapProjectil(PicNum, 0, New Vector2(ConvertMapX((x * 32)), ConvertMapY((y * 32)) - 15), Degrees)
            End If

            ' A projectile with combo 2 gets a second copy of frame 0, drawn 10 pixels lower than
            ' the main one.
            If combo = 2 Then
                RenderTexture(Tex_Projectil(PicNum), ConvertMapX((x * 32)), ConvertMapY((y * 32)) - 5, 0, 0, 32, 32, 32, 32, dfColor, GameWindow, Degrees)
            End If

        Catch ex As NullReferenceException
        End Try

    End Sub

    ''' <summary>
    ''' projectilTexture picks the 32-pixel column within the texture: 0 → x 0, 2 → x 64.
    ''' </summary>
    Sub DrawMapProjectil(projectilSprite As Integer, projectilTexture As Byte, projectilPos As Vector2, projectilDegress As Integer)
        RenderTexture(Tex_Projectil(projectilSprite), projectilPos.x, projectilPos.y, 0 + (32 * projectilTexture), 0, 32, 32, 32, 32, dfColor, GameWindow, projectilDegress)
    End Sub

    ''' <summary>
    ''' Draws a green-tinted footprint for Steps(Index) from UI texture 50. StepCount is set to the
    ''' number of 32-pixel columns in that texture.
    ''' </summary>
    Sub DrawSteps(ByVal Index As Long)
        Dim SpriteTop As Long, plyrySprite As Integer

        Try
            StepCount = Tex_UI(50).graphic.texture.Size.X / 32

            With Steps(Index)
                ' A step is shown only for 500 ms after its timer; after that the call returns
                ' without drawing.
                If .timer + 500 < GetTickCount Then Exit Sub

                ' Sprite is 1-based, so sprite 1 uses source x 0..32 and sprite 3 uses x 64..96;
                ' SpriteTop stays 0, so the top row is used.
                plyrySprite = (.Sprite - 1)

                Dim sRect As modTypes.newRECT
                sRect.top = SpriteTop
                sRect.bottom = sRect.top + 32

                sRect.left = plyrySprite * 32
                sRect.right = sRect.left + 32

                RenderTexture(Tex_UI(50).graphic.texture, ConvertMapX(.X * 32), ConvertMapY(.Y * 32), sRect.left, sRect.top, sRect.right - sRect.left, sRect.bottom - sRect.top, sRect.right - sRect.left, sRect.bottom - sRect.top, ColorRGBA(0, 255, 0, 255), GameWindow)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Compares timerAnim with the ascending thresholds of Frames(numAnim): below Timer1 → Frame1,
    ''' then Frame2, Frame3 and Frame4 for each later window. At or past Timer4, a spell returns 255
    ''' and anything else returns Frame4. Example: thresholds 100/200/300/400 and timerAnim 250 give
    ''' Frame3. If no window matches, the result stays 0.
    ''' </summary>
    Function GetCharAnimation(numAnim As Long, timerAnim As Long, Optional isSpell As Boolean = False) As Long
        Dim AnimGet As Long

        AnimGet = Frames(numAnim).Pic

        If timerAnim < Frames(numAnim).Timer1 Then
            GetCharAnimation = Frames(numAnim).Frame1
        End If
        If timerAnim < Frames(numAnim).Timer2 And timerAnim >= Frames(numAnim).Timer1 Then
            GetCharAnimation = Frames(numAnim).Frame2
        End If
        If timerAnim < Frames(numAnim).Timer3 And timerAnim >= Frames(numAnim).Timer2 Then
            GetCharAnimation = Frames(numAnim).Frame3
        End If
        If timerAnim < Frames(numAnim).Timer4 And timerAnim >= Frames(numAnim).Timer3 Then
            GetCharAnimation = Frames(numAnim).Frame4
        End If
        If timerAnim >= Frames(numAnim).Timer4 Then
            If isSpell Then
                GetCharAnimation = 255
            Else
                GetCharAnimation = Frames(numAnim).Frame4
            End If
        End If

        GetCharAnimation = GetCharAnimation

    End Function

    ''' <summary>
    ''' A KillPaperdoll value above zero returns 255 whatever the time. PaperCheck 0 returns 0.
    ''' Otherwise the same time windows as GetCharAnimation pick PFrame1..PFrame4, and PFrame4 stays
    ''' in use from Timer4 on.
    ''' </summary>
    Function GetPaperdollAnimation(numAnim As Long, timerAnim As Long) As Long
        Dim AnimGet As Long = 0

        AnimGet = Frames(numAnim).Paperdoll
        If Frames(numAnim).KillPaperdoll > 0 Then GetPaperdollAnimation = 255 : Exit Function

        ' validate config
        If Frames(numAnim).PaperCheck = 0 Then Exit Function

        If timerAnim < Frames(numAnim).Timer1 Then
            GetPaperdollAnimation = Frames(numAnim).PFrame1
        End If
        If timerAnim < Frames(numAnim).Timer2 And timerAnim >= Frames(numAnim).Timer1 Then
            GetPaperdollAnimation = Frames(numAnim).PFrame2
        End If
        If timerAnim < Frames(numAnim).Timer3 And timerAnim >= Frames(numAnim).Timer2 Then
            GetPaperdollAnimation = Frames(numAnim).PFrame3
        End If
        If timerAnim < Frames(numAnim).Timer4 And timerAnim >= Frames(numAnim).Timer3 Then
            GetPaperdollAnimation = Frames(numAnim).PFrame4
        End If
        If timerAnim >= Frames(numAnim).Timer4 Then
            GetPaperdollAnimation = Frames(numAnim).PFrame4
        End If

        GetPaperdollAnimation = GetPaperdollAnimation

    End Function


    ''' <summary>
    ''' Uses the same time windows to pick Left1..Left4, but the final Left4 case only starts at
    ''' Timer4+50. Returns 0 when PaperCheck is 0.
    ''' </summary>
    Function GetLeftAnim(numAnim As Integer, timerAnim As Long, Index As Integer) As Integer
        Dim AnimGet As Integer
        AnimGet = Frames(numAnim).Paperdoll
        Dim calcDir As Byte

        ' validate config
        If Frames(numAnim).PaperCheck = 0 Then Exit Function

        ' Turns the player's facing into a column number: Right 0, Up 1, Left 2, Down 3. Only
        ' animation 21 uses it.
        Select Case GetPlayer(Index).dir
            Case DirectionType.Down
                calcDir = 3
            Case DirectionType.Left
                calcDir = 2
            Case DirectionType.Right
                calcDir = 0
            Case DirectionType.Up
                calcDir = 1
        End Select

        If timerAnim < Frames(numAnim).Timer1 Then
            GetLeftAnim = Frames(numAnim).Left1
        End If
        If timerAnim < Frames(numAnim).Timer2 And timerAnim >= Frames(numAnim).Timer1 Then
            GetLeftAnim = Frames(numAnim).Left2
        End If
        If timerAnim < Frames(numAnim).Timer3 And timerAnim >= Frames(numAnim).Timer2 Then
            GetLeftAnim = Frames(numAnim).Left3
        End If
        If timerAnim < Frames(numAnim).Timer4 And timerAnim >= Frames(numAnim).Timer3 Then
            GetLeftAnim = Frames(numAnim).Left4
        End If
        If timerAnim >= Frames(numAnim).Timer4 + 50 Then
            GetLeftAnim = Frames(numAnim).Left4
        End If

        ' For animation 21, a frame of 0 or 4 is replaced by the facing column. Example: Left4 = 4
        ' with the player facing Left returns 2.
        If numAnim = 21 Then
            If GetLeftAnim = 4 Or GetLeftAnim = 0 Then
                GetLeftAnim = calcDir
            End If
        End If

        GetLeftAnim = GetLeftAnim

    End Function

    ''' <summary>
    ''' Searches crafting slots 1 to 255 for the given recipe id and stops at the first match.
    ''' </summary>
    Function HasRecipe(Craft As UInt16) As Boolean
        HasRecipe = False

        For i As Long = 1 To 255
            If GetPlayerCrafting(i) = Craft Then
                HasRecipe = True
                Exit For
            End If
        Next i

        HasRecipe = HasRecipe
    End Function

    ''' <summary>
    ''' Font skins in this list draw numbers in each Number's own nColor; DrawNumber draws every
    ''' other skin in dfColor.
    ''' </summary>
    Function IsColoredFont(skinNum As UInt16) As Boolean
        Select Case skinNum
            Case 3, 11, 18, 22, 26, 33, 40
                Return True
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Draws the floating text of Number(Index) for 1500 ms after Created, then clears it. Each
    ''' call adds 1 to Scroll, and the text moves 0.6 pixels per unit of Scroll.
    ''' </summary>
    Sub DrawNumber(Index As Integer)
        Try
            If NotValid(Index, 300) Then Exit Sub

            Dim TempX As Integer
            Dim TempY As Integer
            Dim i As Integer
            Dim maxtick As Long


            ' Calc width
            With Number(Index)
                ' Character i is drawn at TempX+8*i, so 16-pixel glyphs advance by 8 pixels and
                ' overlap.
                For i = 1 To 10
                    .Width(i) = (8 * i)
                Next

                maxtick = 1500

                If .Pos.y > 0 Then
                    ' Centres the text on the tile and rises as Scroll grows. Example: "1234" at
                    ' Scroll 10 gives TempX = x+16-16 = x and TempY = y-18-6 = y-24.
                    TempX = .Pos.x + 16 - ((Len(.aMsg) \ 2) * 8)
                    TempY = .Pos.y - 16 - 2 - (.Scroll * 0.6)
                    .Scroll = .Scroll + 1
                Else
                    ' When Pos.y is 0 or less, the text starts 2 pixels below the tile's y and
                    ' moves down as Scroll grows.
                    TempX = .Pos.x + Int(16) - ((Len(.aMsg) \ 2) * 8)
                    TempY = .Pos.y - Int(16) + 18 + (.Scroll * 0.6)
                    .Scroll = .Scroll + 1
                End If

                TempX = ConvertMapX(TempX)
                TempY = ConvertMapY(TempY)

                Dim drawcolor As Color

                If GetTickCount < .Created + maxtick Then
                    Dim numeric As Boolean = IsNumeric(.aMsg)

                    ' Non-numeric text is drawn with the normal font in nColor, and the call
                    ' returns right after.
                    If Not numeric Then
                        DrawFonte(Number(Index).aMsg, .nColor, TempX, TempY, 0, GameWindow)
                        Exit Sub
                    ElseIf numeric = True Then
                        Try
                            drawcolor = IIf(IsColoredFont(.Skin), .nColor, dfColor)
                            For i = 1 To Len(.aMsg)
                                ' Each digit .Num(i) picks a 16-pixel column of the font skin; for
                                ' example, 7 uses source x 112. Errors while drawing digits are
                                ' ignored.
                                RenderTexture(Tex_Fonts(.Skin), TempX + .Width(i), TempY, (16) * (Int(.Num(i))), 0, 16, 16, 16, 16, drawcolor, GameWindow)
                            Next
                        Catch
                        End Try
                    End If
                Else
                    ' Once 1500 ms have passed since Created, the entry is cleared instead of
                    ' drawn.
                    ClearNumber(Index, True)
                End If

            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

#End Region


End Module
