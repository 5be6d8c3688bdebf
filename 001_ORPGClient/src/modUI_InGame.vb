' Runs two minigame windows, a roulette wheel and a strength meter, each drawn by Draw and driven
' by mouse events. SpinnerWheel.Start opens the wheel with a target slot and a 2-second lockout.
' After the lockout, a release outside the window sets clicked, and the wheel then runs one more
' slow turn until it reaches slot times 5 degrees. StrengthGame moves a score toward 114 against a
' 10-second deadline and reports a scaled score through Send_Button.
Imports ORPGClient.Core
Imports ORPGClient.Core.Automatization
Imports ORPGClient.Enums
Imports ORPGClient.Types
Imports ORPGClient.Logic
Imports System.Runtime.InteropServices.Marshal
Imports SFML.Graphics
Imports SFML.Window
Imports Keyboard = SFML.Window.Keyboard

Public Class SpinnerWheel

    ''' <summary>
    ''' One full turn in degrees, and Rotate wraps rotation back to 0 once it reaches this value.
    ''' </summary>
    Public MAX_SPINNERWHEEL_VALUE As UShort = 360

    ''' <summary>
    ''' Set when the wheel stops on its target, after which Rotate does nothing until Clear resets
    ''' it.
    ''' </summary>
    Public result As Boolean

    Private rotation As UShort
    Private rotationResult As UShort
    ''' <summary>
    ''' Becomes true at the first wrap to 0 after a click, cutting the step from 5 to 1.
    ''' </summary>
    Private loadingResult As Boolean

    Private clicked As Boolean
    ''' <summary>
    ''' Tick count before which releases are not taken as clicks and the stop hint stays hidden.
    ''' </summary>
    Private spinningTimer As Long

    Sub Rotate()
        If result Then Exit Sub

        ' Steps of 5 and 1 both divide 360, so the angle lands exactly on 360 and the next call
        ' resets it to 0.
        If rotation < MAX_SPINNERWHEEL_VALUE Then
            rotation += IIf(loadingResult, 1, 5)
        Else
            rotation = 0
            If clicked Then loadingResult = True
        End If

        If clicked Then
            ' Targets wrap after a full turn. The check waits for the steps of 1, so the wheel
            ' always slows before it stops.
            If loadingResult AndAlso rotation > 0 AndAlso rotation Mod MAX_SPINNERWHEEL_VALUE = (rotationResult * 5) Mod MAX_SPINNERWHEEL_VALUE Then
                ' Slot 80 gives 400 mod 360 = 40, so the slow turn stops at 40 degrees. Slot 0
                ' only matches at 360, which is stored as 0.
                rotation = (rotationResult * 5) Mod MAX_SPINNERWHEEL_VALUE
                result = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the target and the lockout are set here, so values left by an earlier spin stay until
    ''' Clear runs.
    ''' </summary>
    Sub Start(ByVal _rotationResult As Byte)
        initUI(UIEnum.SPINNERWHEEL, -1)
        GUIAction(UIEnum.SPINNERWHEEL, False, False)

        rotationResult = _rotationResult
        spinningTimer = GetTickCount() + 2000
    End Sub

    Sub Clear()
        rotation = 0
        rotationResult = 0
        result = False
        loadingResult = False
        clicked = False
    End Sub

    Sub Draw(ByVal x As Integer, y As Integer, size As Vector2)
        DrawBox(size.x, size.y, x, y, dfColor, 3)
        Dim yCenter As Integer = y + 128

        ' The wheel is drawn at twice its 182-pixel source size and turned by the negated angle,
        ' while the red pointer above it never rotates.
        RenderTexture(Tex_UI(232).graphic.texture, x + size.x / 2, yCenter, 0, 0, 182, 182, 364, 364, dfColor, GameWindow, -(rotation), True, False, 0, True, Flip.Normal)
        RenderTexture(Tex_UI(233).graphic.texture, x + 2 + size.x / 2 - 10.5, yCenter - 105, 0, 0, 21, 28, 42, 57, getColor.Red, GameWindow, 0, False, False, 0, False, Flip.Normal)

        DrawFonte(rotation.ToString(), dfColor, x + 10, y + 5, 0, GameWindow, False, 1, 0, 0, 1.0F)

        If Not clicked And GetTickCount() > spinningTimer Then
            DrawFonte("Click to stop roulette!", dfColor, x + 80, y + 255, 0, GameWindow, False, 1, 0, 0, 1.0F)
        End If
    End Sub

    Sub MouseDown(buttonId As MOUSE)
        If buttonId = MOUSE.Left Then
            If Not HandleMouseDownByWindow(UIEnum.SPINNERWHEEL, 50, 0) Then Exit Sub
        End If
    End Sub

    Public Sub MouseUp(ByVal buttonId As MOUSE)

        Dim tmpIndex As UShort
        Dim inUI As Boolean

        If buttonId = MOUSE.Left Then


            ' Each control index up to 50 is tested in turn. Button 1 sends its press and closes
            ' the window, and the loop ends once inUI comes back true.
            For i = 1 To 50
                tmpIndex = HandleMouseUpByWindow(UIEnum.SPINNERWHEEL, i, inUI)

                Select Case tmpIndex
                    Case GUIWindow(UIEnum.SPINNERWHEEL).Button(1)
                        Send_Button(UIEnum.SPINNERWHEEL, 1, 0, Nothing, 0)
                        CloseUI(UIEnum.SPINNERWHEEL)
                End Select

                If inUI Then Exit For
            Next

            ' A release outside every control, made after the lockout, is the stop click that
            ' Rotate waits for.
            If Not inUI Then
                If GetTickCount() > spinningTimer Then clicked = True
            End If
        End If
    End Sub

End Class

Public Class StrengthGame
    ''' <summary>
    ''' Equals the 114-pixel height of the bar that DrawBar fills.
    ''' </summary>
    Private MAX_SCORE As Byte = 114

    Public active As Boolean = True
    Public score As Byte = 0
    Private result As Boolean
    ''' <summary>
    ''' The 10-second deadline counts from construction, not from Start.
    ''' </summary>
    Private timer As Long = GetTickCount() + 10000
    Private pushTimer As Long

    Sub New()
        result = False
    End Sub

    Sub Start()
        initUI(UIEnum.STRENGTHGAME, -1)
        GUIAction(UIEnum.STRENGTHGAME, False, False)
    End Sub

    Public Sub Increase()
        If Not active Then Exit Sub

        ' Scores move in steps of 3, so they run 0, 3 and on up to exactly 114. The call made at
        ' 114 ends the game as a win.
        If score < MAX_SCORE Then
            score += 3
            ' Starts a 100 ms span during which Draw passes 64 instead of 0 for the button sprite.
            pushTimer = GetTickCount() + 100
        Else
            Finish(True)
        End If
    End Sub

    Public Sub Decrease()
        If Not active Then Exit Sub

        If score > 0 Then score -= 3

        ' Only Decrease checks the deadline, so a timeout loss is detected on the first Decrease
        ' after 10 seconds.
        If GetTickCount() > timer Then
            Finish(False)
        End If
    End Sub

    Sub Finish(_result As Boolean)
        Try
            active = False
            result = _result
            ' A full 114 gives 199.5, which rounds to 200 and still fits in a Byte.
            Dim tmpScore As Byte = score * 1.75
            Send_Button(UIEnum.STRENGTHGAME, 1, tmpScore, Nothing, 0)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Sub Draw(ByVal x As Integer, y As Integer, size As Vector2)
        Try

            DrawBox(size.x, size.y, x, y, dfColor, 3)
            Dim gamePos As Vector2 = New Vector2(x + 150 - 45.5, y + 150 - 81.5)

            Dim alphaPush As Byte = IIf(pushTimer > GetTickCount, 64, 0)

            RenderTexture(Tex_UI(229).graphic.texture, gamePos.x - 3, gamePos.y + 95, alphaPush, 0, 64, 59, 64, 59, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
            RenderTexture(Tex_UI(230).graphic.texture, gamePos.x, gamePos.y, 0, 0, 91, 163, 91, 163, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)

            DrawBar(gamePos.x + 63, gamePos.y + 34)

            Dim showScore As Byte = interfaceStrengthGameInstance.score * 1.75

            If active Then

                ' Whole seconds left, held at 0 after the deadline until Decrease ends the game.
                Dim timeLeft As Long = CInt((timer - GetTickCount()) / 1000)

                If timeLeft < 0 Then timeLeft = 0
                DrawFonte(timeLeft.ToString(), dfColor, x + 15, y + 10, 0, GameWindow, False, 2, 0, 0, 1.0F)
                DrawFonte(showScore.ToString(), dfColor, x + 15, y + 35, 0, GameWindow, False, 2, 0, 0, 1.0F)
            Else
                If result Then
                    RenderTexture(Tex_UI(231).graphic.texture, gamePos.x + 52, gamePos.y - 15, 0, 0, 38, 42, 38, 42, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    DrawFonte("You won!", getColor.Green, x + 15, y + 10, 0, GameWindow, False, 2, 0, 0, 1.0F)
                Else
                    DrawFonte("You lose!", getColor.Red, x + 15, y + 10, 0, GameWindow, False, 2, 0, 0, 1.0F)
                End If

                DrawFonte(showScore.ToString(), dfColor, x + 15, y + 30, 0, GameWindow, False, 2, 0, 0, 1.0F)
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The brown overlay covers the top MAX_SCORE minus score pixels, so the bar fills from the
    ''' bottom. At score 60, 54 pixels stay covered.
    ''' </summary>
    Sub DrawBar(ByVal x As Integer, y As Integer)
        RenderTexture(Tex_Bars(19), x, y, 0, 0, 14, 114, 14, 114, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
        RenderTexture(Tex_White, x, y, 0, 0, 14, MAX_SCORE - score, 14, MAX_SCORE - score, ColorRGBA(92, 54, 32, 255), GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub

    Sub MouseDown(buttonId As MOUSE)
        If buttonId = MOUSE.Left Then
            If Not HandleMouseDownByWindow(UIEnum.STRENGTHGAME, 50, 0) Then Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Only button 1 is handled, and it closes the window. Unlike the wheel, releases elsewhere do
    ''' nothing.
    ''' </summary>
    Public Sub MouseUp(ByVal buttonId As MOUSE)

        Dim tmpIndex As UShort
        Dim inUI As Boolean

        If buttonId = MOUSE.Left Then

            For i = 1 To 50
                tmpIndex = HandleMouseUpByWindow(UIEnum.STRENGTHGAME, i, inUI)

                Select Case tmpIndex
                    Case GUIWindow(UIEnum.STRENGTHGAME).Button(1)
                        CloseUI(UIEnum.STRENGTHGAME)
                End Select

                If inUI Then Exit For
            Next

        End If
    End Sub

End Class
