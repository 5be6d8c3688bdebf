' Client game-logic helpers. Combat figures (physical and magic defense, dodge, spell MP cost) are
' derived from the player's stats, class, level, equipped items and buff bonuses. Text helpers
' turn a centre or right-edge X into a starting X using font width data. ProcessWeather and
' ProcessEarth move per-frame visual effects held in shared module state (WeatherParticle, the
' ParallaxEarth fields), driven by the current map's MapAnimation settings. Most routines read
' shared state such as Player, MyIndex, TileView and MapAnimation, so they expect the local player
' and map to be loaded before they run.
Option Explicit On
Imports ORPGClient.modUI_Chat
Imports System.Drawing.Imaging
Imports System.Threading
Imports SFML.Audio
Imports SFML.Window
Imports SFML.Graphics
Imports SFML.System
Imports SFML.Graphics.Glsl
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports Steamworks
Imports VB = Microsoft.VisualBasic
Partial Module modGameLogic

    ''' <summary>
    ''' Builds defense in stages: a class-scaled base stat, then item defense from all 16 equipment
    ''' slots, then an optional level bonus from GetArmorBonus, then a cut to 80%, and last the buff
    ''' bonus, so buffs are not reduced. Example: class 2 above level 5 with endurance 20 gives
    ''' CInt(20*2.35)=47; items adding 10 make 57; CInt(57*0.8)=46, plus any defense buff. If the
    ''' player is not playing, no value is assigned and the function returns 0.
    ''' </summary>
    Public Function GetPlayerDefense(playerIndex As Integer, Type As modEnumerations.Defense) As Integer
        Try

            If modPlayer.IsPlaying(playerIndex) Then

                Dim x As Integer
                Dim i As Integer

                Select Case Type
                    Case modEnumerations.Defense.Phisic
                        i = GetPlayerStat(playerIndex, Stats.endurance, 0, False)
                        Select Case Player(playerIndex).GetClass()
                            Case 1
                                GetPlayerDefense = CInt(i * 1.8)
                            Case 3
                                GetPlayerDefense = CInt(i * 2.25)
                            Case 2
                                GetPlayerDefense = CInt(i * 2.35)
                            Case 4
                                GetPlayerDefense = CInt(i * 2.25)
                            Case Else
                                GetPlayerDefense = i * 2
                        End Select

                        ' At level 5 or below, the class multiplier is replaced by a flat x2; a
                        ' class 1 player with endurance 10 gets 20 instead of CInt(18).
                        If Player(playerIndex).GetLevel() <= 5 Then GetPlayerDefense = i * 2

                        ' Slots 1 to 16 are cast to the Equipment enum; an empty slot has num 0
                        ' and adds nothing.
                        For x = 1 To 16
                            If GetPlayerEquip(playerIndex, CType(x, modEnumerations.Equipment)).num > 0 Then
                                GetPlayerDefense = GetPlayerDefense + modGameEditors.GetItemInt(GetPlayerEquip(playerIndex, CType(x, modEnumerations.Equipment)).num, MyItemInt.Defense)
                            End If
                        Next

                    Case modEnumerations.Defense.Magic
                        i = GetPlayerStat(playerIndex, Stats.intelligence, 0, False)

                        Select Case Player(playerIndex).GetClass()
                            Case 3
                                ' Magic base is level plus weighted intelligence and spirit;
                                ' classes other than 3 also add an endurance share. Example for
                                ' class 1, level 10, endurance 20, intelligence 30, spirit 10:
                                ' 10+5+45+8.5=68.5, which CInt rounds half-to-even to 68.
                                GetPlayerDefense = CInt((Player(playerIndex).GetLevel()) + (i * 0.8) + (GetPlayerStat(playerIndex, Stats.spirit, 0, False) * 0.85))
                            Case 1
                                GetPlayerDefense = CInt((Player(playerIndex).GetLevel()) + (GetPlayerStat(playerIndex, Stats.endurance, 0, False) * 0.25) + (i * 1.5) + (GetPlayerStat(playerIndex, Stats.spirit, 0, False) * 0.85))
                            Case Else
                                GetPlayerDefense = CInt((Player(playerIndex).GetLevel()) + (GetPlayerStat(playerIndex, Stats.endurance, 0, False) * 0.75) + (i * 1.4) + (GetPlayerStat(playerIndex, Stats.spirit, 0, False) * 0.85))
                        End Select

                        For x = 1 To 16
                            If GetPlayerEquip(playerIndex, CType(x, modEnumerations.Equipment)).num > 0 Then
                                GetPlayerDefense = GetPlayerDefense + modGameEditors.GetItemInt(GetPlayerEquip(playerIndex, CType(x, modEnumerations.Equipment)).num, MyItemInt.MagicDefense)
                            End If
                        Next

                    ' Any other defense type returns 0 at once, skipping the armor bonus and
                    ' buffs.
                    Case Else
                        Return 0
                End Select

                ' The armor bonus is level/2.5 rounded by CInt; level 12 gives 4.8, so 5 points.
                If GetArmorBonus(playerIndex, Type) Then
                    GetPlayerDefense = GetPlayerDefense + CInt((Player(playerIndex).GetLevel()) / 2.5)
                End If

                ' The 80% factor applies to base, items and armor bonus together.
                GetPlayerDefense = CInt((GetPlayerDefense) * 0.8)
                ' Only Phisic and Magic reach this line, so IIf picks the defense buff for Phisic
                ' and the magic-defense buff otherwise.
                GetPlayerDefense = GetPlayerDefense + modDataBase.GetBuffBonus(playerIndex, CType(IIf(Type = modEnumerations.Defense.Phisic, BuffType.defense, BuffType.magicDefense), BuffType))
                Return GetPlayerDefense
            End If
        Catch ex As Exception
            ' Any exception is logged through GetExceptionInfo and the caller gets 0 defense.
            GetExceptionInfo(ex, "", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Dodge is the square root of a scaled agility, plus a tenth of each equipped item's dodge
    ''' attribute. The sum is capped at 60 before buffs, so a dodge buff can push the result past
    ''' 60. Example with agility 40: classes 2 and 4 get sqrt(400)=20, other classes sqrt(100)=10.
    ''' </summary>
    Public Function GetPlayerDodge(playerIndex As UShort) As Double
        Try
            If Not modPlayer.IsPlaying(playerIndex) Then Return 0
            Dim Chance As Integer

            ' get base chance
            Select Case Player(playerIndex).GetClass()
                Case 2, 4
                    Chance = CInt(Math.Sqrt(GetPlayerStat(playerIndex, Stats.agility, 0, False) * 10))
                Case Else
                    Chance = CInt(Math.Sqrt(GetPlayerStat(playerIndex, Stats.agility, 0, False) * 2.5))
            End Select

            ' get bonus from equipment
            For i = 1 To 16
                ' The item number held in each slot is used directly as the index into Item to
                ' read its dodge attribute.
                Dim slotNum As UShort = GetPlayerEquip(playerIndex, CType(i, modEnumerations.Equipment)).num
                If Item(slotNum).attribute.dodge > 0 Then
                    Chance += Item(slotNum).attribute.dodge / 10
                End If
            Next

            ' cap it
            If Chance >= 60 Then Chance = 60

            'chance
            Return Chance + GetBuffBonus(playerIndex, BuffType.dodge)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns a whole number from Low to High inclusive. Rnd is in [0,1), so for Low 1 and High 6,
    ''' 6*Rnd lies in [0,6), Int gives 0 to 5, and adding Low gives 1 to 6. Randomize reseeds VB's
    ''' generator on every call.
    ''' </summary>
    Public Function Random(Low As Long, High As Long) As Long
        Randomize()
        Return CLng(Int((High - Low + 1) * Rnd()) + Low)
    End Function

    ''' <summary>
    ''' Stores the current tick count in the shared TimerFunction, the start point that OffTimer
    ''' measures from.
    ''' </summary>
    Public Sub OnTimer()
        TimerFunction = GetTickCount()
    End Sub

    ''' <summary>
    ''' Reports the milliseconds since the last OnTimer as seconds: 1500 ticks shows "1.5s". A
    ''' message box is used when MsgB is True, otherwise the console.
    ''' </summary>
    Public Sub OffTimer(Optional MsgB As Boolean = True)
        If MsgB Then
            MsgBox(CStr((GetTickCount() - TimerFunction) / 1000) & "s")
        Else
            Console.WriteLine(CStr((GetTickCount() - TimerFunction) / 1000) & "s")
        End If
    End Sub

    ''' <summary>
    ''' Builds a code from random characters. Each character comes from one of three ASCII ranges:
    ''' 65–90 uppercase, 48–57 digits, 97–122 lowercase. Each pass of the inner loop tries six
    ''' characters, and the outer loop repeats until at least six exist. The shared Captcha field is
    ''' cleared; the new code reaches the caller only as the return value.
    ''' </summary>
    Public Function CreateCaptcha() As String
        Captcha = ""
        CreateCaptcha = vbNullString
        Do While Len(CreateCaptcha) < 6
            For i = 1 To 6
                Select Case rand(1, 3)
                    Case 1
                        CreateCaptcha = CreateCaptcha & Chr(rand(65, 90))
                    Case 2
                        CreateCaptcha = CreateCaptcha & Chr(rand(48, 57))
                    Case 3
                        CreateCaptcha = CreateCaptcha & Chr(rand(97, 122))
                End Select
            Next
        Loop
    End Function

    ''' <summary>
    ''' Resets indices 0 to 400 of both Chat and ShowChat, so both arrays must hold at least 401
    ''' entries. Each ShowChat entry is replaced by a fresh ChatRec whose Text is then set to an
    ''' empty string rather than left as Nothing.
    ''' </summary>
    Public Sub ClearChat()
        For A = 0 To 400
            Chat(A).Text = vbNullString
            Chat(A).OffTmr = 0
            Chat(A).Tsp = 0
            Chat(A).Color = New Color
            Chat(A).MultiLine = False

            ShowChat(A) = New ChatRec
            ShowChat(A).Text = ""
        Next
    End Sub
    ''' <summary>
    ''' Blanks one bubble. Unless simpleClean is set, it then scans down from 255 to 1 and moves
    ''' chatBubbleIndex to the highest bubble still active. If none is active, chatBubbleIndex keeps
    ''' its old value, and index 0 is never examined.
    ''' </summary>
    Public Sub ClearChatBubble(ByVal index As Long, Optional simpleClean As Boolean = False)
        Dim i As Integer

        With chatBubble(index)
            .Active = False
            .Colour = New Color
            .Msg = vbNullString
            .Target = 0
            .TargetType = 0
            .Timer = 0
            .duration = 0
        End With

        If Not simpleClean Then
            For i = 255 To 1 Step -1
                If chatBubble(i).Active Then
                    chatBubbleIndex = CUShort(i)
                    Exit For
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns the left X that centres the text on X. It sums, for each character, the width that
    ''' FontData(Type).Font stores at GetAlphabeth's index plus 1, plus the font's separation.
    ''' Example: three characters of width 6 with separation 1 weigh 21, so X=100 gives
    ''' CInt(89.5)=90 (half-to-even). Empty text is measured as "x". An invalid Type or any
    ''' exception returns Nothing, which is 0 for Integer.
    ''' </summary>
    Public Function AlignCenter(ByVal myText As String, ByVal X As Integer, Optional Type As Byte = 1) As Integer
        Dim weight As Integer
        Dim i As Integer
        Dim CharVal As Integer

        Try
            If String.IsNullOrEmpty(myText) Then myText = "x"
            If NotValid(Type, 20) Then Return Nothing

            For i = 0 To myText.Length - 1
                CharVal = CInt(GetAlphabeth(myText.Substring(i, 1)) + 1)
                weight = weight + (FontData(Type).Font(CharVal) + FontData(Type).Separation)
            Next

            AlignCenter = CInt(X - (weight / 2))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns X minus half of GetTextWidth's width; a 50-pixel string centred on 200 starts at
    ''' 175. In VB, = treats an empty string as equal to Nothing, so both null and empty text exit
    ''' early and return 0.
    ''' </summary>
    Public Function FontAlignCenter(ByVal Text As String, ByVal X As Integer, Optional fontSize As Byte = 13, Optional fontType As Byte = 1) As Integer
        If Text = Nothing Then Exit Function
        If Text = vbNullString Then Text = "x"
        FontAlignCenter = FontAlignCenter + CInt(GetTextWidth(Text, fontSize, fontType))
        FontAlignCenter = CInt(X - (FontAlignCenter / 2))
    End Function
    ''' <summary>
    ''' Returns X minus the text width, so the text ends at X. With no declared return type the
    ''' function returns Object, and null or empty text exits early with Nothing.
    ''' </summary>
    Public Function FontRightAlign(ByVal Text As String, ByVal X As Integer, Optional fontSize As Byte = 13, Optional fontType As Byte = 1)
        Dim TextSize As Integer
        If Text = Nothing Then Exit Function
        If Text = vbNullString Then Text = "x"
        TextSize = CInt(GetTextWidth(Text, fontSize, fontType))
        Return X - TextSize
    End Function

    ''' <summary>
    ''' Called once per frame. It may claim one free slot among particles 1 to 255, then advances
    ''' every in-use particle. It exits for a Clone server option, a map with no weather type, or
    ''' when the map's DayNight is not 2 and it is not daytime. WeatherRate defaults to 3 and
    ''' WeatherSpeed to 10 when unset.
    ''' </summary>
    Public Sub ProcessWeather()
        Dim i As Long, n As Long, d As Long
        Dim MaxParticles As Long
        Dim weatherType As Long, weatherIntensity As Long
        Dim rnd As New System.Random()

        If ServerOption.Clone Then Exit Sub

        MaxParticles = 255

        weatherType = MapAnimation(Player(MyIndex).GetMap()).WeatherType

        If weatherType <= 0 Then Exit Sub

        ' Not binds more loosely than =, so this reads Not (DayNight = 2): weather runs when
        ' DayNight is 2 or when it is daytime.
        If Not Map.DayNight = 2 And Not DayTime Then Exit Sub

        weatherIntensity = MapAnimation(Player(MyIndex).GetMap()).WeatherSpeed
        d = MapAnimation(Player(MyIndex).GetMap()).WeatherRate

        If d <= 0 Then d = 3

        If weatherIntensity <= 0 Then weatherIntensity = 10

        'Spawn
        If weatherType > 0 Then
            ' A particle is spawned only when rand(1, d) returns 1, so a larger WeatherRate spawns
            ' less often.
            If rand(1, d) = 1 Then
                ' The first free slot is taken and the loop exits, so at most one particle appears
                ' per call; if all 255 are busy, nothing spawns.
                For n = 1 To MaxParticles
                    With WeatherParticle(n)
                        If .InUse = Nothing Then
                            .InUse = True
                            WeatherParticle(n).Type = Nothing
                            .timer = Nothing
                            If DayTime Then
                                .alpha = 255
                            Else
                                .alpha = 225
                            End If
                            ' Movement stores the map's weather type, which chooses both the spawn
                            ' pattern below and the update rule in the second loop.
                            .Movement = MapAnimation(Player(MyIndex).GetMap()).WeatherType

                            Select Case .Movement
                                ' Snow starts one tile above the view top (tiles are 32 pixels) at
                                ' a random X across the screen width. Its speed lies between half
                                ' the intensity and the full intensity, so 5 to 10 for the default
                                ' 10.
                                Case 1 'Snow
                                    .Sprite = rand(129, 131)
                                    .Size = rand(20, 34)
                                    .Velocity = rand(CLng(weatherIntensity / 2), weatherIntensity)
                                    .X = (TileView.left * 32) + rnd.Next(32, ScreenWidth)
                                    .Y = ((TileView.top - 1) * 32)
                                ' Fog enters at the view's left edge at a random height and drifts
                                ' right at speed 5 to 10.
                                Case 2 'Fog
                                    .Sprite = rand(132, 134)
                                    .Size = rand(25, 35)
                                    .Velocity = rand(5, 10)
                                    .X = (TileView.left * 32)
                                    .Y = (TileView.top * 32) + rand(-32, ScreenHeight)
                                ' Any other weather type is handled as rain, spawned like snow but
                                ' slower.
                                Case Else   'Rain
                                    .Sprite = rand(132, 134)
                                    .Size = rand(20, 34)
                                    .Velocity = rand(2, 5)
                                    .X = (TileView.left * 32) + rnd.Next(32, ScreenWidth)
                                    .Y = ((TileView.top - 1) * 32)
                            End Select
                            Exit For
                        End If
                    End With
                Next
            End If
        End If

        'Update Weather Particles
        For i = 1 To MaxParticles
            If WeatherParticle(i).InUse Then
                Select Case WeatherParticle(i).Movement
                    Case 1
                        ' A particle past the right or bottom edge of the view is freed, which
                        ' returns its slot for reuse by the spawn loop.
                        If WeatherParticle(i).X > (TileView.right * 32) Or WeatherParticle(i).Y > (TileView.bottom * 32) Then
                            WeatherParticle(i).InUse = False
                            Exit Select
                        End If

                        ' For snow, Type counts updates as the particle's age. After 140 updates,
                        ' each frame has a 1-in-125 chance to set timer to 1. From then on the
                        ' flake stops moving and fades.
                        WeatherParticle(i).Type += 1

                        If WeatherParticle(i).Type > 140 Then
                            If Not WeatherParticle(i).timer = 1 Then
                                If rand(1, 125) = 1 Then
                                    WeatherParticle(i).timer = 1
                                Else
                                    If WeatherParticle(i).rotation >= 360 Then
                                        WeatherParticle(i).rotation = Nothing
                                    Else
                                        WeatherParticle(i).rotation += 3
                                    End If

                                    ' Inside the snow case Movement is 1, so this moves the flake
                                    ' straight down by its velocity.
                                    Select Case WeatherParticle(i).Movement
                                        Case 0 ' lines f
                                            WeatherParticle(i).X += WeatherParticle(i).Velocity
                                            WeatherParticle(i).Y += WeatherParticle(i).Velocity
                                        Case 1 'Dots
                                            WeatherParticle(i).X += 0
                                            WeatherParticle(i).Y += WeatherParticle(i).Velocity
                                        Case 2 ' lines f
                                            WeatherParticle(i).X += WeatherParticle(i).Velocity
                                            WeatherParticle(i).Y += 0
                                    End Select
                                End If
                            Else
                                ' A fading flake loses 2 alpha per update and is freed once the
                                ' next step would reach 0 or below; from 255 that takes about 127
                                ' updates.
                                If WeatherParticle(i).alpha - 2 > Nothing Then
                                    WeatherParticle(i).alpha -= 2
                                Else
                                    WeatherParticle(i).InUse = Nothing
                                End If
                            End If
                        Else
                            ' Rotation climbs 3 degrees per update and wraps to 0 after reaching
                            ' 360.
                            If WeatherParticle(i).rotation >= 360 Then
                                WeatherParticle(i).rotation = Nothing
                            Else
                                WeatherParticle(i).rotation += 3
                            End If

                            Select Case WeatherParticle(i).Movement
                                Case 0 ' lines f
                                    WeatherParticle(i).X += WeatherParticle(i).Velocity
                                    WeatherParticle(i).Y += WeatherParticle(i).Velocity
                                Case 1 'Dots
                                    WeatherParticle(i).X += 0
                                    WeatherParticle(i).Y += WeatherParticle(i).Velocity
                                Case 2 ' lines f
                                    WeatherParticle(i).X += WeatherParticle(i).Velocity
                                    WeatherParticle(i).Y += 0
                            End Select
                        End If
                    ' Fog is freed at the view edges like snow, and otherwise rotates and moves
                    ' right by its velocity each update.
                    Case 2
                        If WeatherParticle(i).X > (TileView.right * 32) Or WeatherParticle(i).Y > (TileView.bottom * 32) Then
                            WeatherParticle(i).InUse = False
                            Exit Select
                        End If

                        If WeatherParticle(i).rotation >= 360 Then
                            WeatherParticle(i).rotation = Nothing
                        Else
                            WeatherParticle(i).rotation += 3
                        End If

                        Select Case WeatherParticle(i).Movement
                            Case 0 ' lines f
                                WeatherParticle(i).X += WeatherParticle(i).Velocity
                                WeatherParticle(i).Y += WeatherParticle(i).Velocity
                            Case 1 'Dots
                                WeatherParticle(i).X += 0
                                WeatherParticle(i).Y += WeatherParticle(i).Velocity
                            Case 2 ' lines f
                                WeatherParticle(i).X += WeatherParticle(i).Velocity
                                WeatherParticle(i).Y += 0
                        End Select
                    ' Rain moves straight down by its velocity, with no rotation or fading.
                    Case Else
                        If WeatherParticle(i).X > (TileView.right * 32) Or WeatherParticle(i).Y > (TileView.bottom * 32) Then
                            WeatherParticle(i).InUse = False
                            Exit Select
                        End If

                        WeatherParticle(i).Y += WeatherParticle(i).Velocity
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Manages one falling parallax sprite while the map has an EarthType above 0. When none is
    ''' active, it picks sprite 2 to 4 and a random X that keeps the sprite inside the screen width,
    ''' and starts it one sprite-height above the top. Each call moves it down 4 pixels. Once it
    ''' passes ScreenHeight it is released, so the next call starts a new one.
    ''' </summary>
    Public Sub ProcessEarth()
        Dim EarthType As Long = 1

        If ServerOption.Clone Then Exit Sub

        EarthType = MapAnimation(Player(MyIndex).GetMap()).EarthType
        If EarthType <= 0 Then Exit Sub

        If Not ParallaxEarthinUse Then
            ParallaxEarthinUse = True
            ParallaxEarthSprite = rand(2, 4)
            ParallaxEarthX = rand(0, ScreenWidth - Tex_Parallax(ParallaxEarthSprite).Size.X)
            ParallaxEarthY = 0 - Tex_Parallax(ParallaxEarthSprite).Size.Y
        End If

        If ParallaxEarthinUse Then
            If ParallaxEarthY > ScreenHeight Then
                ParallaxEarthinUse = Nothing
            Else
                ParallaxEarthY += 4
            End If
        End If

    End Sub
    ''' <summary>
    ''' Verifica se o ponto especificado está dentro de um cubo.
    ''' </summary>
    ''' <param name="CurPos"></param>
    ''' <param name="CubePos"></param>
    ''' <param name="CubeSize"></param>
    ''' <returns>Retorna um valor que indica se o ponto especificado está dentro do cubo.</returns>
    Public Function IsTriggerBox(CurPos As Vector2, CubePos As Vector2, CubeSize As Vector2, Optional applyZoom As Boolean = False) As Boolean

        ' Zoom scales only the box position and size, so CurPos must already be in zoomed screen
        ' pixels.
        If applyZoom Then
            CubePos = New Vector2(CInt(CubePos.x * ScreenZoom), CInt(CubePos.y * ScreenZoom))
            CubeSize = New Vector2(CInt(CubeSize.x * ScreenZoom), CInt(CubeSize.y * ScreenZoom))
        End If

        ' Edges count as inside: a box at (10,10) of size (20,20) contains x and y from 10 to 30.
        ' If the point is outside, the result is never set and stays False.
        If CurPos.x >= CubePos.x And CurPos.x <= CubePos.x + CubeSize.x Then
            If CurPos.y >= CubePos.y And CurPos.y <= CubePos.y + CubeSize.y Then
                ' hai dans la box.
                IsTriggerBox = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns X minus the width from GetFontWidth, so the text ends at X.
    ''' </summary>
    Public Function rightAlign(Text As String, X As Integer, Optional FontType As Byte = 1) As Integer
        Dim Size As Integer
        Size = GetFontWidth(Text, FontType)
        rightAlign = X - Size

    End Function


    ''' <summary>
    ''' Margen widens the minimap bounds by the same amount on every side, and boundary values count
    ''' as inside. A NullReferenceException while reading the bounds is treated as outside.
    ''' </summary>
    Public Function isInMiniMap(Pos As Vector2, Optional Margen As Byte = 0) As Boolean
        Try

            If IsNothing(Pos) Then Return False
            If Pos.x < MiniMapView.left - Margen Then Return False
            If Pos.x > MiniMapView.right + Margen Then Return False
            If Pos.y < MiniMapView.top - Margen Then Return False
            If Pos.y > MiniMapView.bottom + Margen Then Return False

            Return True
        Catch ex As NullReferenceException
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each out-of-range branch is empty and leaves the result False; only a position within all
    ''' four TileView bounds (plus Margen) returns True. Pos is compared with TileView directly, so
    ''' it is in tile units.
    ''' </summary>
    Public Function isInScreen(Pos As Vector2, Optional Margen As Byte = 0) As Boolean
        If Pos.x < TileView.left - Margen Then
        ElseIf Pos.x > TileView.right + Margen Then
        ElseIf Pos.y < TileView.top - Margen Then
        ElseIf Pos.y > TileView.bottom + Margen Then
        Else
            isInScreen = True
        End If
    End Function

    ''' <summary>
    ''' Spells whose Stat is 5 add 0.6 MP per player level, but only above level 3; other spells add
    ''' 0.3 per level at every level. Example with base 10 at level 10: 16 for Stat 5, otherwise 13.
    ''' A base cost of 0 or less always returns 0.
    ''' </summary>
    Public Function GetSpellMPCost(Index As Integer, spellNum As Integer) As Integer
        Try
            With Spell(spellNum)
                If .MPCost > 0 Then
                    Select Case .Stat
                        Case 5
                            GetSpellMPCost = .MPCost
                            If Player(Index).GetLevel() > 3 Then GetSpellMPCost = CInt(GetSpellMPCost + (Player(Index).GetLevel() * 0.6))
                        Case Else
                            GetSpellMPCost = CInt(.MPCost + (Player(Index).GetLevel() * 0.3))
                    End Select
                Else
                    Return 0
                End If
            End With

            Return GetSpellMPCost
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Picks one step toward the tracking target. Track 2 follows map NPC TrackNpc, Track 1 a fixed
    ''' TrackX/TrackY tile, and Track 3 returns TrackPoint unchanged. A direction is adopted when
    ''' CheckDirection for it returns False. Later axes override earlier ones, so an open horizontal
    ''' move wins over an open vertical one before the final adjustment. The declared return type is
    ''' absent, so the result is Object.
    ''' </summary>
    Public Function GetBasicDirection(ByRef TrackNpc As Integer)
        Dim NpcIndex As Integer
        Dim SearchX As Integer
        Dim SearchY As Integer
        Dim UpDis As Integer
        Dim DownDis As Integer
        Dim LeftDis As Integer
        Dim RightDis As Integer
        Dim MyPos As Vector2 = New Vector2(modDataBase.GetPlayerX(MyIndex), modDataBase.GetPlayerY(MyIndex))

        ' The player's current facing is the fallback when no direction gets chosen.
        GetBasicDirection = modPlayer.GetPlayer(MyIndex).dir
        ShowTrack = True
        Select Case Track
            Case 2
                NpcIndex = TrackNpc
                SearchX = MapNpc(NpcIndex).Pos.x
                SearchY = MapNpc(NpcIndex).Pos.y
            Case 1
                NpcIndex = 1
                SearchX = TrackX
                SearchY = TrackY
            Case 3
                GetBasicDirection = TrackPoint
                Exit Function
        End Select


        ' CheckDirection indices 0, 1, 2 and 3 are tested for up, down, left and right
        ' respectively.
        If MyPos.y > SearchY Then 'PLayer is bigger
            UpDis = MyPos.y - SearchY
            If Not CheckDirection(0) Then
                GetBasicDirection = CByte(DirectionType.Up)
            ElseIf MyPos.x = SearchX And (MyPos.y - 1) = SearchY Then
                If Track = 2 Then
                    ShowTrack = False
                    Return CByte(DirectionType.Up)
                End If
            End If
        End If

        If MyPos.y < SearchY Then 'Player is lower
            DownDis = SearchY - MyPos.y
            If Not CheckDirection(1) Then
                GetBasicDirection = CByte(DirectionType.Down)
            ElseIf MyPos.x = SearchX And (MyPos.y + 1) = SearchY Then
                If Track = 2 Then
                    ShowTrack = False
                    Return CByte(DirectionType.Down)
                End If
            End If

        End If

        If MyPos.x > SearchX Then 'Player si more to the right
            RightDis = MyPos.x - SearchX
            If Not CheckDirection(2) Then
                GetBasicDirection = CByte(DirectionType.Left)
            ElseIf (MyPos.x - 1) = SearchX And MyPos.y = SearchY Then
                If Track = 2 Then
                    ShowTrack = False
                    Return CByte(DirectionType.Left)
                End If
            End If

        End If

        If MyPos.x < SearchX Then ' Player is more to the left
            LeftDis = SearchX - MyPos.x
            If Not CheckDirection(3) Then
                GetBasicDirection = CByte(DirectionType.Right)
            ElseIf (MyPos.x + 1) = SearchX And MyPos.y = SearchY Then
                If Track = 2 Then
                    ShowTrack = False
                    Return CByte(DirectionType.Right)
                End If
            End If

        End If

        ' Turns a chosen horizontal step into a vertical one when the vertical gap is larger.
        ' Example: player at (5,10), target at (7,2): Right is chosen with LeftDis 2 and UpDis 8,
        ' so Up is returned. Only these four combinations are adjusted.
        If DownDis > LeftDis And GetBasicDirection = CByte(DirectionType.Right) Then
            Return CByte(DirectionType.Down)
        ElseIf UpDis > LeftDis And GetBasicDirection = CByte(DirectionType.Right) Then
            Return CByte(DirectionType.Up)
        ElseIf UpDis > RightDis And GetBasicDirection = CByte(DirectionType.Left) Then
            Return CByte(DirectionType.Up)
        ElseIf LeftDis > UpDis And GetBasicDirection = CByte(DirectionType.Up) Then
            Return CByte(DirectionType.Right)
        End If
    End Function

    ''' <summary>
    ''' First totals, per distinct required item, how many the inventory slots 1 to 49 hold: the
    ''' stack value for stackable items, 1 per slot otherwise. Then it subtracts ItemVal times
    ''' crfValue for each requirement. Example: 3 of item 7 per craft, crfValue 2 and a stack of 5
    ''' gives 5-6=-1, so False. An ItemReq of 0 means no requirement.
    ''' </summary>
    Public Function canCraft(crfNum As UShort, crfValue As UShort) As Boolean

        Dim itemNum As UShort
        Dim countItems(2000) As Integer
        Dim x As Integer
        Dim i As Long 'recipeRequeriment


        'itensRequeridos
        For i = 1 To 3
            itemNum = Crafting(crfNum).ItemReq(i)
            ' A nonzero count means the item was already totalled, so an item listed twice is
            ' counted once and both requirements draw from that shared total. Item numbers must
            ' fit the 0–2000 countItems array.
            If itemNum <> Nothing And countItems(itemNum) = Nothing Then
                ' we have an item, find out if we have enough of it (stackable or not?)
                For x = 1 To 49
                    If GetInvItemNum(CByte(x)) = itemNum Then
                        If Item(itemNum).Stackable = True Then
                            countItems(itemNum) += GetInvItemValue(CByte(x))
                        Else
                            countItems(itemNum) += 1
                        End If
                    End If
                Next
            End If
        Next

        'fazer verificação
        For i = 1 To 3
            If Crafting(crfNum).ItemReq(i) <> Nothing Then
                itemNum = Crafting(crfNum).ItemReq(i)
                countItems(itemNum) -= Crafting(crfNum).ItemVal(i) * crfValue
                If countItems(itemNum) < Nothing Then Return False ' tem? mas não pode fazer a receita.
            End If
        Next

        'tem e pode fazer
        Return True

    End Function

    ''' <summary>
    ''' Returns the pixel offset of an animation frame, one frame per 50 units of Time, with
    ''' maxSize/Size frames (CByte rounds the ratio). Example: Size 32 and maxSize 128 give 4
    ''' frames, and Time 120 falls in (100,150], so the result is 64. Time below 50, exactly 50, or
    ''' beyond total*50 returns 0.
    ''' </summary>
    Public Function animTexture(Size As Integer, maxSize As Integer, Time As Long) As Integer
        Dim total As Byte = CByte(maxSize / Size)

        For i = 1 To total - 1
            If Time < 50 Then
                Return Nothing
            ElseIf Time > i * 50 And Time <= (i + 1) * 50 Then
                Return Size * i
            End If
        Next
        Return animTexture
    End Function

    ''' <summary>
    ''' Clears every primary and secondary direction flag, the shift state and CanMoveNow, so no
    ''' held input keeps the player moving.
    ''' </summary>
    Public Sub StopMovement()
        CanMoveNow = False
        DirUp = False
        DirDown = False
        DirLeft = False
        DirRight = False
        SecDirUp = False
        SecDirDown = False
        SecDirLeft = False
        SecDirRight = False
        ShiftDown = False
    End Sub
End Module
