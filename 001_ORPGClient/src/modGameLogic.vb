' Updates the client's per-tick animation state, which is kept in module-level fields. DefineTimer
' adds a fixed step to each timer slot and wraps several of them at fixed ceilings. ParallaxLogic
' scrolls two background offsets, FadeLogic moves a fade amount toward 0 or 255, and GifLogic
' cycles a character-creation frame counter for each class. None of these routines return a value;
' they only change shared globals.
Partial Module modGameLogic

    ' Accurate GetTickCount
    Public Declare Function timeGetTime Lib "winmm.dll" () As UInteger

    ' Used for accurate timer
        Public Function SystemGetTickCount() As Object
            ' Returns a boxed Integer, which turns negative after about 24.9 days of uptime.
            Return Environment.TickCount
        End Function

        ''' <summary>
        ''' Masking the widened Integer keeps only its low 32 bits as a non-negative Long, so a
        ''' TickCount of -1 becomes 4294967295.
        ''' </summary>
        Public Function GetTickCount() As Long
            ' timeGetTime's milliseconds since the system started, as an unsigned 32-bit count;
            ' winmm.dll is Windows-only.
            GetTickCount = Environment.TickCount And &HFFFFFFFFL
        End Function

        Public Sub DefineTimer()
            ' Defines the timers

            If Timer(TimerType.Frame) >= 1000 Then
                Timer(TimerType.Frame) = 0
            End If

            ' The reset runs before the increment, so Frame stays in 25..1000: 975 becomes 1000,
            ' and the next call resets it to 0 and then adds 25.
            Timer(TimerType.Frame) += 25
            DefAnimTimer += 25

            Timer(TimerType.Anim1) += 25
            Timer(TimerType.Anim2) += 25
            Timer(TimerType.Anim3) += 25

            ' In the same way, FPS stays in 10..1500, Projectile in 10..200 and PlayerMove in
            ' 10..300.
            If Timer(TimerType.FPS) >= 1500 Then
                Timer(TimerType.FPS) = 0
            End If

            Timer(TimerType.FPS) += 10

            If Timer(TimerType.Projectile) >= 200 Then
                Timer(TimerType.Projectile) = 0
            End If

            Timer(TimerType.Projectile) += 10

            If Timer(TimerType.PlayerMove) >= 300 Then
                Timer(TimerType.PlayerMove) = 0
            End If

            Timer(TimerType.PlayerMove) += 10
            Timer(TimerType.KeyTimer) += 7
            Timer(TimerType.OutputMsg) += 50
            MapAnimRoute += 10
            Timer(TimerType.Music) += 50
            Timer(TimerType.LogOutTime) += 50
            MapAnimLoop += 50

            ' Here the reset takes the place of the increment, so Sweetalert runs 0, 10, ..., 260
            ' and then goes back to 0.
            If Timer(TimerType.Sweetalert) > 250 Then
                Timer(TimerType.Sweetalert) = 0
            Else
                Timer(TimerType.Sweetalert) += 10
            End If
        End Sub

        Public Sub ParallaxLogic()
            If Not GameStarted() Or DemoQuest.stageClass Then
                'Parallax Mode 2
                If ParallaxX2 <= -ScreenWidth Then
                    ParallaxX2 = 0
                Else
                    ParallaxX2 = ParallaxX2 - 1
                End If
                If ParallaxY2 = 0 Then
                    ParallaxY2 = -ScreenHeight
                Else
                    ParallaxY2 = ParallaxY2 + 1
                End If
            End If
        End Sub

        Public Sub FadeLogic()
            ' The <> tests stop only on an exact hit, so the amount must stay a multiple of 5 to
            ' land on 255 (51 steps) or on 0.
            If AtenuarType = 2 Then
                'Nada
            ElseIf AtenuarType = 1 Then
                If MontoAtenuar <> 255 Then MontoAtenuar = MontoAtenuar + 5
            ElseIf AtenuarType = 0 Then
                If MontoAtenuar <> 0 Then MontoAtenuar = MontoAtenuar - 5
            End If
        End Sub

        Public Sub GifLogic(selClass As PlayerClass, Optional playerTwo As Boolean = False)
            ' Each class's offset is the sum of the frame counts of the classes before it: Knight
            ' has 26 frames, Mage 32, Hunter 23, giving offsets 0, 26, 58 and 81; the timer cycles
            ' through 1..N.
            Select Case selClass
                Case PlayerClass.Knight
                    NewCharacterClass = 0

                    If NewCharacterTimer < 26 Then
                        NewCharacterTimer = NewCharacterTimer + 1
                    Else
                        NewCharacterTimer = 1
                    End If
                Case PlayerClass.Mage
                    NewCharacterClass = 26

                    If NewCharacterTimer < 32 Then
                        NewCharacterTimer = NewCharacterTimer + 1
                    Else
                        NewCharacterTimer = 1
                    End If
                Case PlayerClass.Hunter
                    NewCharacterClass = 58

                    If NewCharacterTimer < 23 Then
                        NewCharacterTimer = NewCharacterTimer + 1
                    Else
                        NewCharacterTimer = 1
                    End If
                Case PlayerClass.Stalker
                    NewCharacterClass = 81

                    If NewCharacterTimer < 26 Then
                        NewCharacterTimer = NewCharacterTimer + 1
                    Else
                        NewCharacterTimer = 1
                    End If
            End Select

            If ServerOption.Demo Then
                ' Convert.ToInt32 maps False to slot 0 and True to slot 1.
                PlayerNewCharAnim(Convert.ToInt32(playerTwo)) = NewCharacterClass
                PlayerNewCharTimer(Convert.ToInt32(playerTwo)) = NewCharacterTimer
            End If
        End Sub

    Public Formula As FormulaRec
    Public Const MAX_CAPTCHALEN As Byte = 6

    Private Declare Function GetAsyncKeyState Lib "user32" (VKey As Integer) As Integer

    Public RestrictedWords(100) As String

End Module
