' Draws several overlay pieces (a countdown box, a timed fade-in sprite effect, a looping preview
' animation, window titles and close buttons) and turns GUI window settings into pixel coordinates
' for windows and their buttons. Window placement flows from getScreenPositionX and
' getScreenPositionY, which add a window's offset to the offset of the window named by its Type,
' optionally scale by the GetScreenView factor, then apply a numeric anchor code.
' GetScreenPosition pairs those two results, GetUIPos adds per-window adjustments on top, and
' GetButtonPosition and GetMenuUIPos add a button's own X/Y to a window origin. The animation
' routines read and advance shared timer and frame state (AnimInstance, StaffSoundTimer,
' StaffSoundFrame), so they expect to be called once per rendered frame.
Option Explicit On

Imports SFML.Graphics
Imports SFML.System
Imports ORPGCharacterEngine.ASFW
Imports ORPGCharacterEngine.ORPGCharacterEngine

Partial Module modGraphics

    ''' <summary>
    ''' Draws a 190-wide box near the top centre showing a countdown as "LABEL HH:MM:SS". A positive
    ''' ServerTimer wins; otherwise the party-quest time is used, but only on a party-quest map
    ''' while the player is in a party. Nothing is drawn when neither source gives a positive value.
    ''' Any exception is swallowed so the overlay cannot stop the frame.
    ''' </summary>
    Public Sub DrawGameTime()
        Dim X As Integer
        Dim Y As Integer
        Dim Txt As String
        Dim Time As Integer
        Try : If InCashShop Then Exit Sub
            'Set view to where we need it
            SetGameView(True, ScreenZoom)

            ' The game view is zoomed, so the screen centre in view units is ScreenWidth / (2 *
            ' zoom); subtracting 95, half the box width, centres the box. With ScreenWidth 1280
            ' and zoom 2 the centre is 320 and the box spans 225 to 415.
            X = CInt(ScreenWidth / (2.0! * ScreenZoom)) - 95
            Y = 5

            If ServerTimer > 0 Then
                Time = ServerTimer
            ElseIf Moral(Map.Moral).bool(_MapMoralBool._isPartyQuest) Then
                If Party.Leader > 0 And Party.PartyQuest.time > 0 Then
                    Time = Party.PartyQuest.time
                End If
            End If

            If Time > 0 Then
                ' Only the Hours, Minutes and Seconds parts of the TimeSpan are shown, so whole
                ' days are dropped: 3725 seconds shows 01:02:05, and 90000 seconds shows 01:00:00.
                Dim TS As TimeSpan = TimeSpan.FromSeconds(Time)
                Txt = String.Format("{0} {1}:{2}:{3}", GetText(366, Nothing).ToUpper(), TS.Hours.ToString().PadLeft(2, "0"c), TS.Minutes.ToString.PadLeft(2, "0"c), TS.Seconds.ToString.PadLeft(2, "0"c))

                DrawBox(190, 36, X, Y, getColor.Original, 1)
                ' X + 95 is the box centre; half the text width at font size 11 is subtracted to
                ' centre the text, and CInt rounds the result to whole pixels.
                DrawFonte(Txt, dfColor, CInt(X + 95 - GetFontWidth(Txt, 11) / 2) + 3, 13, 0, GameWindow, False, 11, 0, 0, 1.0F)
            End If

        Catch ex As Exception

        End Try

        ' Restores the normal view after either normal completion or a caught exception. The
        ' cash-shop early exit skips this line, but it happens before the view was switched.
        SetGameView(False, ScreenZoom)
    End Sub

    ''' <summary>
    ''' Plays a fixed 1500-unit timeline for AnimInstance(Index) keyed on MasterTimer, which this
    ''' routine reads but never advances. Each band picks the NPC sprite's alpha and source column
    ''' (texNum), how far below its resting point the sprite sits, and which 192x192 cell of effect
    ''' texture 21 to show. The sprite rises from 12 pixels down to 0 while fading in, then fades
    ''' back out. Once the timer reaches 1500, the instance is cleared.
    ''' </summary>
    Public Sub DrawStalkerAnimation(Index As Integer, AnimPos As Vector2)
        ' ***** Find out what frame we are rendering, then render *****
        Dim Alpha As Integer
        Dim texNum As Integer
        Dim lockindex As Integer
        Dim timed As Long

        With AnimInstance(Index)
            timed = .MasterTimer
            lockindex = -1
            Alpha = 0
            texNum = 0

            Dim Fade As Byte = 0
            Dim yOffset As New Vector2(AnimPos.X, AnimPos.Y)

            ' Bands are tested in ascending order, and each GoTo CheckDone stops at the first
            ' match. Below 200 the sprite alpha stays 0, so only the first effect cell is visible.
            If timed < 100 Then
                lockindex = 0
                GoTo CheckDone
            End If
            If timed < 150 Then
                lockindex = 0
                GoTo CheckDone
            End If
            If timed < 200 Then
                Alpha = 10
                texNum = 0
                yOffset.Y += 12
                lockindex = 192
                GoTo CheckDone
            End If
            If timed < 300 Then
                Alpha = 15
                texNum = 0
                yOffset.Y += 10
                lockindex = 192
                GoTo CheckDone
            End If
            If timed < 400 Then
                Alpha = 25
                texNum = 0
                yOffset.Y += 8
                lockindex = 192
                GoTo CheckDone
            End If
            If timed < 500 Then
                Alpha = 50
                texNum = 64
                yOffset.Y += 6
                lockindex = 384
                GoTo CheckDone
            End If
            If timed < 600 Then
                Alpha = 100
                texNum = 64
                yOffset.Y += 4
                lockindex = 384
                GoTo CheckDone
            End If
            If timed < 700 Then
                Alpha = 150
                texNum = 64
                yOffset.Y += 2
                lockindex = 384
                GoTo CheckDone
            End If
            If timed < 800 Then
                Alpha = 200
                texNum = 128
                lockindex = 576
                GoTo CheckDone
            End If
            If timed < 900 Then
                Alpha = 255
                texNum = 128
                lockindex = 576
                GoTo CheckDone
            End If
            ' Fade = 1 moves the effect source to the second row (source y 192) for the 900 to
            ' 1099 bands.
            If timed < 1000 Then
                Alpha = 255
                texNum = 128
                lockindex = 384
                Fade = 1
                GoTo CheckDone
            End If
            If timed < 1100 Then
                Alpha = 200
                texNum = 0
                lockindex = 576
                Fade = 1
                GoTo CheckDone
            End If
            ' From 1100 onward lockindex stays -1, so the effect is no longer drawn and only the
            ' sprite fades out, from alpha 150 to 25.
            If timed < 1200 Then
                Alpha = 150
                texNum = 0
                GoTo CheckDone
            End If
            If timed < 1300 Then
                Alpha = 100
                texNum = 0
                GoTo CheckDone
            End If
            If timed < 1400 Then
                Alpha = 50
                texNum = 0
                GoTo CheckDone
            End If
            If timed < 1500 Then
                Alpha = 25
                texNum = 0
                GoTo CheckDone
            End If
CheckDone:
            ' At 1500 or more no band matched. The instance is reset here and nothing is drawn
            ' this frame.
            If timed >= 1500 Then
                .MasterSprite = 0
                .MasterTimer = 0
            Else
                ' The effect's Y uses AnimPos.Y minus 13 rather than yOffset, so the effect stays
                ' still while the sprite rises. Its source cell is column lockindex, in row 0 or
                ' row 192 chosen by Fade.
                If lockindex >= 0 Then RenderTexture(AnimationsGFX(21), .MasterPos.X + yOffset.X, .MasterPos.Y + AnimPos.Y - 13,
                                                     lockindex, IIf(Fade > 0, 192, 0), 192, 192, 192, 192, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' Draws a 64x64 sprite cell 65 and 45 pixels inside the effect's origin, shifted
                ' by the rising offset. For example, timed 450 gives alpha 50, source column 64,
                ' the sprite 6 pixels lower than its final spot, and effect column 384.
                RenderTexture(Tex_Npc(AnimInstance(Index).MasterSprite), AnimInstance(Index).MasterPos.X + yOffset.X + 65, AnimInstance(Index).MasterPos.Y + yOffset.Y + 45,
                              texNum, 0, 64, 64, 64, 64, ColorRGBA(255, 255, 255, Alpha), GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loops a preview over a black backdrop near the bottom centre: Type False shows an NPC's walk
    ''' frames, and Type True shows an animation sheet. Both branches share slot 1 of
    ''' StaffSoundTimer and StaffSoundFrame. The frame advances once the tick count passes the
    ''' stored tick plus the interval, wrapping after MaxFrames back to 1. Reaching the last frame
    ''' clears SoundPrevAnimation.
    ''' </summary>
    Sub DrawMyAnimStaff(Type As Boolean, tmpIndex As Integer)
        Dim tmpID As Integer = tmpIndex
        Dim MaxFrames As Integer
        Dim width As Integer, height As Integer
        Dim timepersprite As Long
        Dim plus_frames As Integer
        Dim xFrame As Boolean
        Dim index As Integer = 1 ' only 1 Sound
        Select Case Type
            Case False
                ' The bounds check applies to the index as passed in. That index is then replaced
                ' by the NPC's Sprite value, which selects the texture.
                If tmpID <= 0 Or tmpID > GraphicFiles(MyTexture.npc).Max Then Exit Sub

                tmpID = Npc(tmpIndex).int(MyNpcInt.Sprite)
                timepersprite = 125
                MaxFrames = 4

                xFrame = False
                If GetTickCount() >= StaffSoundTimer(index) + timepersprite Then
                    Select Case StaffSoundFrame(index)
                        ' A frame of 0 (the initial value) steps to 1, and a frame at MaxFrames (4
                        ' here) wraps back to 1, so the frame cycles through 1 to 4 every 125
                        ' ticks each.
                        Case Is < MaxFrames : StaffSoundFrame(index) += 1
                        Case Else : StaffSoundFrame(index) = 1
                    End Select
                    StaffSoundTimer(index) = GetTickCount()
                    xFrame = True
                End If

                ' width is still 0 at this point, so the backdrop's left edge is ScreenWidth/2 -
                ' 250 in both branches.
                RenderTexture(Tex_White, ScreenWidth / 2 - width / 2 - 250, ScreenHeight - 300, 0, 0, 400, 400, 400, 400, getColor.Black, GameWindow, 0, False, False, 0, False, Flip.Normal)
                ' The NPC sheet is read as 13 columns by 4 rows, and only row 0 (source y 0) is
                ' drawn.
                width = Tex_Npc(tmpID).Size.X / 13
                height = Tex_Npc(tmpID).Size.Y / 4

                ' The frame numbers 1 to 4 map to sheet columns 4 to 7. With 32-pixel columns,
                ' frame 2 gives source x 160.
                plus_frames = width * (StaffSoundFrame(index) + 3)
                RenderTexture(Tex_Npc(tmpID), ScreenWidth / 2 - width / 2 - 100, ScreenHeight - 200, plus_frames, 0, width, height, width, height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                If StaffSoundFrame(index) = MaxFrames Then SoundPrevAnimation = False 'last frame (prev anim)
            Case True
                If tmpID > 0 And tmpID <= GraphicFiles(MyTexture.animation).Max Then
                    timepersprite = 80
                    MaxFrames = 10

                    xFrame = False
                    If GetTickCount() >= StaffSoundTimer(index) + timepersprite Then
                        Select Case StaffSoundFrame(index)
                            Case Is < MaxFrames : StaffSoundFrame(index) += 1
                            Case Else : StaffSoundFrame(index) = 1
                        End Select
                        StaffSoundTimer(index) = GetTickCount()
                        xFrame = True
                    End If

                    RenderTexture(Tex_White, ScreenWidth / 2 - width / 2 - 250, ScreenHeight - 300, 0, 0, 400, 400, 400, 400, getColor.Black, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    width = AnimationsGFX(tmpID).Size.X / 5
                    height = AnimationsGFX(tmpID).Size.Y / 2

                    ' The animation sheet is 5 columns by 2 rows, read row by row. Frame 7 gives
                    ' row (6 \ 5) = 1 and column 6 Mod 5 = 1.
                    Dim mod_frames As Integer = height * ((StaffSoundFrame(index) - 1) \ 5)
                    plus_frames = width * ((StaffSoundFrame(index) - 1) Mod 5)
                    RenderTexture(AnimationsGFX(tmpID), ScreenWidth / 2 - width / 2 - 100, ScreenHeight - 200, plus_frames, mod_frames, width, height, width, height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
                ' This test sits outside the id check. With an invalid id, MaxFrames stays 0, so
                ' the test only matches if the shared frame is 0.
                If StaffSoundFrame(index) = MaxFrames Then SoundPrevAnimation = False 'last frame (prev anim)
        End Select
    End Sub

#Region "UI Title"
    ''' <summary>
    ''' Centres a title over the window's width, 13 pixels below Pos.Y, using font type 4 unless
    ''' another is given. With Lang.Custom, the window's own UIName text is used when it is
    ''' positive, and strVar otherwise. Any other Custom value is used as a text id, with strVar
    ''' passed to GetText alongside it.
    ''' </summary>
    Sub DrawUITitle(ByVal Index As UIEnum, ByVal Pos As Vector2,
            Optional Custom As Lang = Lang.Custom, Optional strVar As String = Nothing, Optional fontType As Byte = 4)
        Dim String2Write As String
        With GUIWindow(Index)
            Select Case Custom
                Case Lang.Custom
                    'Contains a variable
                    String2Write = IIf(.UIName > 0, GetText(.UIName, Nothing), strVar)
                    DrawFonte(String2Write, dfColor, Pos.X + (.Width \ 2) - GetFontWidth(String2Write, fontType) / 2, Pos.Y + 13, 0, GameWindow, False, fontType, 0, 0, 1.0F)
                Case Else
                    'Contains a variable
                    String2Write = GetText(CInt(Custom), strVar)
                    DrawFonte(String2Write, dfColor, Pos.X + (.Width \ 2) - (GetFontWidth(String2Write, fontType) / 2), Pos.Y + 13, 0, GameWindow, False, fontType, 0, 0, 1.0F)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Draws the 17x17 close button at the window's CloseX/CloseY and shows its hover or pressed
    ''' state. The bank's button is only shown while InBank.
    ''' </summary>
    Sub drawCloseButton(ByVal WindowUI As UIEnum)
        Dim offSetX As Integer
        Dim offSetY As Integer
        Dim X, Y As Integer
        Dim w = 17
        Dim H = 17

        Select Case WindowUI
            Case UIEnum.BANK : If Not InBank Then Exit Sub
        End Select

        With GUIWindow(WindowUI)
            If .Zoom Then
                ' For zooming windows, the hit box uses screen pixels (the offset scaled by zoom),
                ' while drawing uses view units (the window position divided by zoom plus the raw
                ' offset). With window X 400, CloseX 100 and zoom 2, the hit box starts at 600 and
                ' the button is drawn at 300, which is 600 on screen.
                offSetX = GetUIPos(WindowUI).X + (.CloseX * ScreenZoom)
                offSetY = GetUIPos(WindowUI).Y + (.CloseY * ScreenZoom)
                X = GetUIPos(WindowUI).X / ScreenZoom
                Y = GetUIPos(WindowUI).Y / ScreenZoom

                X = X + .CloseX
                Y = Y + .CloseY
            Else
                offSetX = GetUIPos(WindowUI).X + .CloseX
                offSetY = GetUIPos(WindowUI).Y + .CloseY
                X = offSetX : Y = offSetY
            End If

            ' The hit box is 17 pixels, scaled by zoom for zooming windows, so it matches the drawn button.
            If IsTriggerBox(New Vector2(GlobalX, GlobalY), New Vector2(offSetX, offSetY), New Vector2(w * IIf(.Zoom, ScreenZoom, 1), H * IIf(.Zoom, ScreenZoom, 1)), False) Then
                ' While hovered, the button is drawn only if this window is ClickOnGUI: the
                ' pressed texture if mouseState2 is positive, otherwise the hover texture. A
                ' hovered button on any other window is not drawn at all.
                If WindowUI = ClickOnGUI Then RenderTexture(IIf(mouseState2 > 0, Tex_Buttons_C(49), Tex_Buttons_H(49)), X, Y, 0, 0, w, H, w, H, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            Else
                RenderTexture(Tex_Buttons(49), X, Y, 0, 0, w, H, w, H, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If
        End With
    End Sub
#End Region

#Region "Render Text"
    ''' <summary>
    ''' Replaces the ByRef X and Y offsets with the top-left pixel position of a texture of the
    ''' given Size placed at an anchor. Centre anchors add the offset to the centred position.
    ''' Bottom and right anchors subtract the offset from the screen edge less half the size. Top
    ''' and left anchors add the offset to minus half the size. LeftTop hits empty cases in both
    ''' selects, so it yields 0,0. Example: Center, 200x100, screen 1280x720, offsets 0 gives
    ''' 540,310.
    ''' </summary>
    Public Sub getTextureScreenPosition(ByVal SPosition As ScreenPosition, ByRef X As Integer, ByRef Y As Integer, ByVal Size As SFML.System.Vector2u)
        Dim offset_X, offset_Y As Integer
        Select Case SPosition
            Case ScreenPosition.Center, ScreenPosition.CenterLeft, ScreenPosition.CenterRight
                offset_Y = ScreenHeight / 2 - (Size.Y / 2) + Y
            Case ScreenPosition.CenterBottom, ScreenPosition.LeftBottom, ScreenPosition.RightBottom 'bottom
                offset_Y = ScreenHeight - (Size.Y / 2) - Y
            Case ScreenPosition.LeftTop 'top
            Case ScreenPosition.CenterTop, ScreenPosition.RightTop 'top
                offset_Y = (-(Size.Y / 2)) + Y
            Case Else
                offset_Y = Y
        End Select
        Select Case SPosition
            Case ScreenPosition.Center, ScreenPosition.CenterTop, ScreenPosition.CenterBottom 'center
                offset_X = ScreenWidth / 2 - (Size.X / 2) + X
            Case ScreenPosition.CenterLeft 'left
                offset_X = X
            Case ScreenPosition.CenterRight, ScreenPosition.RightTop, ScreenPosition.RightBottom 'right
                offset_X = ScreenWidth - (Size.X / 2) - X
            Case ScreenPosition.LeftTop
            Case ScreenPosition.LeftBottom 'left
                offset_X = (-(Size.X / 2)) + X
            Case Else
                offset_X = SPosition
        End Select

        Y = offset_Y : X = offset_X
    End Sub
#End Region

    ''' <summary>
    ''' Uses the defaults of both axis functions: the anchor comes from the window, the zoom is
    ''' applied, and the X fields are used.
    ''' </summary>
    Public Function GetScreenPosition(ByVal UIIndex) As Vector2
        Return New Vector2(getScreenPositionX(UIIndex), getScreenPositionY(UIIndex))
    End Function

    ''' <summary>
    ''' Vertical pixel position of a window's top edge. offset_Y takes the Y of the window indexed
    ''' by this window's Type. When that value is positive, the two Ys are summed; otherwise the
    ''' window's own Y is used alone. offset_X ends up holding that combined vertical offset.
    ''' Because the select is on the constant 1, only the first branch runs.
    ''' </summary>
    Public Function getScreenPositionY(ByVal UIIndex As Integer, Optional ByVal screenposType As Byte = 0,
             Optional disableZoom As Boolean = False) As Long
        Dim scrnHeight As Integer
        Dim offset_X As Long
        Dim offset_Y As Long

        With GUIWindow(UIIndex)
            If .Zoom Then
                ' Here the height is scaled whenever the window zooms, and disableZoom only
                ' affects the offset scaling further down.
                scrnHeight = .Height * GetScreenView(UIIndex)
            Else
                scrnHeight = .Height
            End If

            offset_Y = GUIWindow(GUIWindow(UIIndex).Type).Y

            Select Case 1
                Case 1
                    If GUIWindow(GUIWindow(UIIndex).Type).Y > 0 Then
                        If GUIWindow(UIIndex).Y > 0 Then
                            offset_X = Math.Abs(offset_Y + GUIWindow(UIIndex).Y)
                        Else
                            offset_X = offset_Y + GUIWindow(UIIndex).Y
                        End If
                    Else
                        offset_X = GUIWindow(UIIndex).Y
                    End If
                Case Else
                    offset_Y = GUIWindow(GUIWindow(UIIndex).Type).defaultY
                    If GUIWindow(GUIWindow(UIIndex).Type).defaultY > 0 Then
                        If GUIWindow(UIIndex).defaultY > 0 Then
                            offset_X = Math.Abs(offset_Y + GUIWindow(UIIndex).defaultY)
                        Else
                            offset_X = offset_Y + GUIWindow(UIIndex).defaultY
                        End If
                    Else
                        offset_X = GUIWindow(UIIndex).defaultY
                    End If
            End Select

            ' The offset is scaled only for zooming windows that also have a nonzero
            ' ScreenPosition, and only when disableZoom is False.
            If GUIWindow(UIIndex).Zoom And GUIWindow(UIIndex).ScreenPosition Then
                'Update Offset Position
                If Not disableZoom Then offset_X *= GetScreenView(UIIndex)
            End If

            If screenposType = 0 Then screenposType = GUIWindow(UIIndex).ScreenPosition

            ' Anchors 1, 2 and 3 centre vertically: with ScreenHeight 720, height 200 and offset
            ' 10, the top is 360 - 100 + 10 = 270. Anchors 5, 7 and 9 measure upward from
            ' ScreenHeight minus half the height. For 4, 6 and 8, the function value is still 0,
            ' so the result is the offset minus half the height.
            Select Case screenposType
                Case 1, 2, 3
                    getScreenPositionY = ScreenHeight / 2 - (scrnHeight / 2) + offset_X
                Case 5, 7, 9
                    getScreenPositionY = ScreenHeight - (scrnHeight / 2) - offset_X
                Case 4, 6, 8 'left 
                    getScreenPositionY -= ((scrnHeight / 2) - offset_X)
                Case Else 'default
                    getScreenPositionY = offset_X
            End Select

            getScreenPositionY = getScreenPositionY
        End With
    End Function

    ''' <summary>
    ''' Horizontal pixel position of a window's left edge. The combined offset is built like the Y
    ''' version, from X when screenposType is 0 and from defaultX for any explicit anchor. Anchors
    ''' 1, 4 and 5 centre the window, 2 uses the raw offset, 3, 8 and 9 measure leftward from the
    ''' right edge less half the width, and 6 and 7 use the offset minus half the width. Example:
    ''' width 300, factor 1.5, offset 20 and anchor 1 on a 1280 screen give 640 - 225 + 30 = 445.
    ''' </summary>
    Public Function getScreenPositionX(ByVal UIIndex As Integer, Optional ByVal screenposType As Byte = 0,
             Optional disableZoom As Boolean = False) As Long
        Dim scrnWidth As Integer
        Dim offset_X As Long
        Dim offset_Y As Long

        With GUIWindow(UIIndex)
            ' Unlike the Y version, disableZoom also keeps the width unscaled here.
            If .Zoom And Not disableZoom Then
                scrnWidth = .Width * GetScreenView(UIIndex)
            Else
                scrnWidth = .Width
            End If

            Select Case screenposType
                Case 0
                    'Calculate Position
                    offset_Y = GUIWindow(GUIWindow(UIIndex).Type).X
                    If GUIWindow(GUIWindow(UIIndex).Type).X > 0 Then
                        If GUIWindow(UIIndex).X > 0 Then
                            offset_X = Math.Abs(offset_Y + GUIWindow(UIIndex).X)
                        Else
                            offset_X = offset_Y + GUIWindow(UIIndex).X
                        End If
                    Else
                        offset_X = GUIWindow(UIIndex).X
                    End If
                Case Else
                    offset_Y = GUIWindow(GUIWindow(UIIndex).Type).defaultX
                    If GUIWindow(GUIWindow(UIIndex).Type).defaultX > 0 Then
                        If GUIWindow(UIIndex).defaultX > 0 Then
                            offset_X = Math.Abs(offset_Y + GUIWindow(UIIndex).defaultX)
                        Else
                            offset_X = offset_Y + GUIWindow(UIIndex).defaultX
                        End If
                    Else
                        offset_X = GUIWindow(UIIndex).defaultX
                    End If
            End Select
            If GUIWindow(UIIndex).Zoom And GUIWindow(UIIndex).ScreenPosition Then
                'Update Offset Position
                If Not disableZoom Then offset_X *= GetScreenView(UIIndex)
            End If

            If screenposType = 0 Then screenposType = GUIWindow(UIIndex).ScreenPosition

            Select Case screenposType
                Case 1, 4, 5
                    getScreenPositionX = ScreenWidth / 2 - (scrnWidth / 2) + offset_X
                Case 2
                    getScreenPositionX = offset_X
                Case 3, 8, 9
                    getScreenPositionX = ScreenWidth - (scrnWidth / 2) - offset_X
                Case 6, 7
                    getScreenPositionX = -(scrnWidth / 2) + offset_X 'Left
                Case Else
                    getScreenPositionX = offset_X
            End Select

            getScreenPositionX = getScreenPositionX
        End With
    End Function

    ''' <summary>
    ''' Returns a button's position as a window origin plus the button's X and Y. Invalid window or
    ''' button numbers give 0,0, as does any exception, which is logged. For zooming windows the
    ''' origin is divided by the GetScreenView factor into view units; in logic mode the button's Y
    ''' is divided too.
    ''' </summary>
    Public Function GetButtonPosition(ByVal uiNum As UIEnum, ByVal buttonNum As Integer, Optional isLogic As Boolean = False) As Vector2
        Try

            If NotValid(uiNum, UIEnum.max_UI) Then Return New Vector2(0, 0)
            If NotValid(buttonNum, MaxButtons) Then Return New Vector2(0, 0)

            Dim X, Y, addY As Integer
            Dim buttonX As Integer = Buttons(buttonNum).X
            Dim buttonY As Integer = Buttons(buttonNum).Y
            Dim Zoom As Single

            With GUIWindow(uiNum)
                If .Zoom Then
                    Zoom = GetScreenView(uiNum)
                    If isLogic Then
                        GetButtonPosition = New Vector2(GetUIPos(uiNum).X / Zoom, GetUIPos(uiNum).Y / Zoom)
                        buttonY = buttonY / Zoom
                    Else
                        GetButtonPosition = New Vector2(GetUIPos(uiNum).X / Zoom, GetUIPos(uiNum).Y / Zoom)
                    End If
                Else
                    GetButtonPosition = GetUIPos(uiNum)
                End If

                Select Case uiNum
                    Case UIEnum.CHAT
                        ' While OnChat, chat buttons ignore the base origin. Their Y is the top of
                        ' the chat line block: window Y + Height - 34 - (lines × (text height + 6)
                        ' + 4). With 8 lines of height 14 and Height 300, that is Y + 102.
                        If OnChat Then
                            Select Case buttonNum
                                Case 60, 61
                                    GetButtonPosition = GetUIPos(uiNum)
                                    ' Button 61 uses the unzoomed window Y plus its own Y, while
                                    ' button 60 takes the line-block top computed just below.
                                    addY = getScreenPositionY(uiNum, 0, True) + Buttons(buttonNum).Y
                                    If buttonNum = 60 Then
                                        addY = (MAX_CHATLINES * (GetTextHeight("W", GetChatFontSize, 1) + 6)) + 4
                                        addY = getScreenPositionY(uiNum) + (.Height - 34 - addY)
                                    End If

                                    ' Below resolution option 7, the right edge is the game menu's
                                    ' unzoomed X minus 8% of the screen width; otherwise it is the
                                    ' chat width. Buttons 60 and 61 are right-aligned to that edge
                                    ' by subtracting their own width.
                                    X = IIf(Options.Resolution < 7, getScreenPositionX(UIEnum.GUI_GAMEMENU, 0, True) - Percentage(ScreenWidth, 8), GUIWindow(uiNum).Width)
                                    Return New Vector2(getScreenPositionX(uiNum) + X - Buttons(buttonNum).Width, addY)
                                Case Else
                                    addY = (MAX_CHATLINES * (GetTextHeight("W", GetChatFontSize, 1) + 6)) + 4
                                    addY = getScreenPositionY(uiNum) + (.Height - 34 - addY)

                                    X = IIf(Options.Resolution < 7, getScreenPositionX(UIEnum.GUI_GAMEMENU) - Percentage(ScreenWidth, 8), GUIWindow(uiNum).Width)
                                    ' Every other chat button sits at chat X plus its own X, on
                                    ' the same row as the line-block top.
                                    Return New Vector2(getScreenPositionX(uiNum) + Buttons(buttonNum).X, addY)
                            End Select
                        End If
                End Select

                Return New Vector2(GetButtonPosition.X + buttonX, GetButtonPosition.Y + buttonY)
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        Return New Vector2(0, 0)
    End Function

    ''' <summary>
    ''' Returns a menu button's screen position: the window that matches the current MenuGUIs state,
    ''' plus the button's X and Y. States not listed fall through to the button's raw coordinates.
    ''' </summary>
    Public Function GetMenuUIPos(ByVal rState As RenderState, ByVal buttonNum As Integer) As Vector2
        Select Case MenuGUIs
            Case RenderState.Server
                Return New Vector2(getScreenPositionX(UIEnum.SERVER_SELECTION) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.SERVER_SELECTION) + Buttons(buttonNum).Y)
            Case RenderState.Register
                Return New Vector2(getScreenPositionX(UIEnum.REGISTER) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.REGISTER) + Buttons(buttonNum).Y)
            Case RenderState.Lobby
                Return New Vector2(getScreenPositionX(UIEnum.UI_MENU_LOGIN) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.UI_MENU_LOGIN) + Buttons(buttonNum).Y)
            Case RenderState.NewChar
                ' On the new-character screen, buttons numbered above 22 belong to the new-char
                ' menu, and the rest are placed against the character window.
                If buttonNum > 22 Then
                    Return New Vector2(getScreenPositionX(UIEnum.UI_MENU_NEWCHAR) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.UI_MENU_NEWCHAR) + Buttons(buttonNum).Y)
                Else
                    Return New Vector2(getScreenPositionX(UIEnum.CHARACTER) + Buttons(buttonNum).X,
                                  getScreenPositionY(UIEnum.CHARACTER) + Buttons(buttonNum).Y)
                End If

            Case RenderState.Modules
                Return New Vector2(getScreenPositionX(UIEnum.MODULES) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.MODULES) + Buttons(buttonNum).Y)
            Case RenderState.ModulesPlus : Return New Vector2(getScreenPositionX(UIEnum.MODULESPLUS) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.MODULESPLUS) + Buttons(buttonNum).Y)
            Case RenderState.SelChar : Return New Vector2(getScreenPositionX(UIEnum.UI_MENU_CHAR) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.UI_MENU_CHAR) + Buttons(buttonNum).Y)
            Case RenderState.Settings : Return New Vector2(getScreenPositionX(UIEnum.SETTINGS) + Buttons(buttonNum).X,
                                   getScreenPositionY(UIEnum.SETTINGS) + Buttons(buttonNum).Y)
            Case 19 : Return New Vector2(getScreenPositionX(71) + Buttons(buttonNum).X,
                                   getScreenPositionY(71) + Buttons(buttonNum).Y)
            Case 18 : Return New Vector2(getScreenPositionX(70) + Buttons(buttonNum).X,
                                   getScreenPositionY(70) + Buttons(buttonNum).Y)

            Case 5, 6, 7, 8, 11, 12, 16
            Case Else
        End Select

        Return New Vector2(Buttons(buttonNum).X, Buttons(buttonNum).Y)
    End Function

    ''' <summary>
    ''' Returns a window's top-left in screen pixels through GetScreenPosition, so zoom and anchors
    ''' are already applied. Invalid indexes return 0,0, and exceptions are logged and also return
    ''' 0,0.
    ''' </summary>
    Public Function GetUIPos(ByVal uiNum As UIEnum, Optional isLogic As Boolean = False) As Vector2
        Try
            If NotValid(uiNum, UIEnum.max_UI) Then Return New Vector2(0, 0)

            With GUIWindow(uiNum)
                If .Zoom Then
                    If isLogic Then
                        GetUIPos = New Vector2(GetScreenPosition(uiNum).X / GetScreenView(uiNum), GetScreenPosition(uiNum).Y / GetScreenView(uiNum))
                        GetUIPos.X -= (.X / GetScreenView(uiNum))
                        GetUIPos.Y -= (.Y / GetScreenView(uiNum))
                        GetUIPos = New Vector2(GetScreenPosition(uiNum).X, GetScreenPosition(uiNum).Y)
                    Else
                        GetUIPos = New Vector2(GetScreenPosition(uiNum).X, GetScreenPosition(uiNum).Y)
                    End If
                Else
                    GetUIPos = GetScreenPosition(uiNum)
                End If

                Select Case uiNum
                    Case UIEnum.CHAT
                        ' The chat origin is moved down to the top of its visible line block,
                        ' using the same Height - 34 - line-block formula as GetButtonPosition.
                        GetUIPos = New Vector2(GetScreenPosition(uiNum).X, GetScreenPosition(uiNum).Y)
                        Dim setTo_Y As Integer = (MAX_CHATLINES * (GetTextHeight("W", GetChatFontSize, 1) + 6)) + 4
                        Return New Vector2(GetUIPos.X, GetUIPos.Y + (.Height - 34 - setTo_Y))
                    Case UIEnum.HOLYRAIN
                        ' HOLYRAIN is stacked below another window: its Y is shifted by the Y
                        ' component of GetUISize for the window that getClassHabUI(0) returns.
                        Return New Vector2(GetUIPos.X, GetUISize(getClassHabUI(0)).Y + GetUIPos.Y)
                    Case Else
                        Return GetUIPos
                End Select
            End With
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
        Return New Vector2(0, 0)
    End Function

End Module
