' Starts an animation by claiming a free AnimInstance slot, filling it from the Animation
' definition and the call's arguments, and playing its sound. AnimationIndex keeps the highest
' slot number ever claimed.
Option Explicit On

Imports SFML.Graphics
Imports SFML.System

Module modAnimation
    Public Sub PlayAnimation(ByVal animationId As UInt16, ByVal Duration As Integer, ByVal Pos As Vector2, Optional ByVal Prefix As String = "", Optional ByVal Type As Byte = 0, Optional ByVal Target As Integer = 0, Optional ByVal Sprite As Integer = 0)
        Dim MySfx As String
        Dim SoundNumber As Integer
        Dim AnimNum As Integer
        AnimNum = 0

        ' Takes the first slot among 1 to 300 whose Animation is 0; when none is free the call
        ' returns without effect.
        For i As Integer = 1 To 300
            If AnimInstance(i).Animation = 0 Then
                AnimNum = i
                If i > AnimationIndex Then AnimationIndex = i
                Exit For
            End If

            If AnimNum = 0 And i = 300 Then Exit Sub
        Next

        If AnimationIndex = 0 Then Exit Sub

        With AnimInstance(AnimNum)
            .Animation = animationId
            .X = Pos.X
            .Y = Pos.Y
            .LockType = Type
            .lockindex = Target
            .Used(0) = True
            .Used(1) = True
            .tempColor(0) = ConvStringToRGBA(Animation(animationId).layer(0).color)
            .tempColor(1) = ConvStringToRGBA(Animation(animationId).layer(1).color)

            If Duration > 0 Then
                ' Duration arrives in seconds and is stored as an absolute tick deadline; a value
                ' of 0 or less leaves the field as it was.
                .Duration = GetTickCount() + (Duration * 1000)
            End If

            If Sprite > 0 Then
                .MasterSprite = Sprite
                .MasterPos = New Vector2(0, 0)
                .MasterTimer = 0
            End If

            If Animation(.Animation).Sound IsNot Nothing Then
                MySfx = Animation(.Animation).Sound

                ' The last four characters of Sound are dropped as an extension. With SoundValue
                ' 3, "hit.wav" plays "hit_" plus the number rand(1, 3) returns, plus ".wav".
                If MySfx <> "None" And MySfx <> "" Then
                    If Animation(.Animation).SoundValue > 0 Then
                        SoundNumber = rand(1, Animation(.Animation).SoundValue)
                        PlaySound(MySfx.Remove(Len(MySfx) - 4) & "_" & SoundNumber & ".wav")
                    Else
                        ' Otherwise a Prefix-specific file in the sound folder is preferred, so
                        ' "slash.wav" with Prefix "_f" tries "slash_f.wav" before "slash.wav".
                        If FileExist(GetAppPath() & "\data Files\sound\" & MySfx.Remove(Len(MySfx) - 4) & Prefix & ".wav") Then
                            PlaySound(MySfx.Remove(Len(MySfx) - 4) & Prefix & ".wav")
                        Else
                            PlaySound(MySfx.Remove(Len(MySfx) - 4) & ".wav")
                        End If
                    End If
                End If
            End If
        End With
    End Sub

End Module
