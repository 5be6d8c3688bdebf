' Filters chat text against a bad-word list by comparing letter sets and word lengths, and draws a
' player character in layers: body, head, hair, ears and equipment paperdolls, with tinting and a
' vertical bob. CharacterSprite.GetCharacterPos builds a SpriteStateOffset whose effect byte
' carries the bob, and GetStateColor picks the tint. Both results then go to the Draw methods,
' which all read the Player entry chosen by Index. Hair and paperdoll placement use the per-race
' PaperdollSprite offset tables, indexed by facing row and animation column. ChatUI turns
' chat-window mouse events into tab switches and changes to the shared chat scroll position.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports SFML.Window
Imports SFML.Graphics
Imports System.Runtime.InteropServices
Imports SF = SFML.Window

Module TextFilter

    ''' <summary>
    ''' Maps digits and punctuation used to disguise words back to letters, or to nothing, so "d0g!"
    ''' normalises to "dog" before comparison.
    ''' </summary>
    Function DefaultDict()
        Dim dict As New Dictionary(Of String, String)
        dict.Add("4", "a")
        dict.Add("0", "o")
        dict.Add("7", "t")
        dict.Add("3", "e")
        dict.Add("!", "")
        dict.Add("?", "")
        dict.Add(".", "")
        dict.Add(",", "")
        dict.Add("-", "t")
        dict.Add("_", "e")
        Return dict
    End Function

    ''' <summary>
    ''' Keeps only the first occurrence of each character and preserves order, so "letter" gives l,
    ''' e, t, r.
    ''' </summary>
    Function RemoveDoubles(charArray As List(Of Char))
        Dim result As New List(Of Char)
        For Each c In charArray
            If Not result.Contains(c) Then
                result.Add(c)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns every character of A that also appears in B, including A's repeats. The callers pass
    ''' deduplicated lists, so the result is the set intersection.
    ''' </summary>
    Function CommonChars(charArrayA As List(Of Char), charArrayB As List(Of Char))
        Dim result As New List(Of Char)
        For Each c In charArrayA
            If charArrayB.Contains(c) Then result.Add(c)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Scores from 0 to 1 as the average of (shared letters / all distinct letters) squared and
    ''' sqrt(shorter length / longer length). For "cat" and "cart" there are 3 shared and 4 total
    ''' letters, giving 0.5625, and sqrt(3)/sqrt(4) is about 0.866, so the score is about 0.716.
    ''' </summary>
    Function WordSimilarity(wordA As String, wordB As String)
        Dim wrdArrA As Char() = wordA
        Dim wrdArrB As Char() = wordB

        Dim letterSetA = RemoveDoubles(wrdArrA.ToList)
        Dim letterSetB = RemoveDoubles(wrdArrB.ToList)

        Dim commonSet = CommonChars(letterSetA, letterSetB)

        ' letterSetAll refers to the same list as letterSetA, so A's list grows here. This is
        ' harmless because commonSet has already been computed.
        Dim letterSetAll = letterSetA
        letterSetAll.AddRange(wrdArrB)
        letterSetAll = RemoveDoubles(letterSetAll)

        ' work out difference in terms of first number of letters and final length
        Dim letterCountBias As Decimal
        ' The divisor is zero only when both words are empty. FilterSentence skips empty inputs,
        ' so that case never reaches this line.
        letterCountBias = (commonSet.Count ^ 2) / (letterSetAll.Count ^ 2)

        Dim minWordLength = Math.Min(wordA.Length, wordB.Length)
        Dim maxWordLength = Math.Max(wordA.Length, wordB.Length)

        Dim lengthBias As Decimal
        lengthBias = Math.Sqrt(minWordLength) / Math.Sqrt(maxWordLength)

        Dim finalBias As Decimal
        finalBias = (letterCountBias + lengthBias) / 2

        Return finalBias
    End Function

    ''' <summary>
    ''' Applies every replacement in turn to the whole string, so later pairs see the output of
    ''' earlier ones.
    ''' </summary>
    Function FormatText(Text As String, charDict As Dictionary(Of String, String))
        Dim result As String = Text
        For Each c In charDict
            result = result.Replace(c.Key, c.Value)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Splits on whitespace and masks each word against each bad word. A score at or above maxBias
    ''' masks the whole original word. A score at or below minBias masks only the embedded bad word.
    ''' Scores between the two bounds leave the word unchanged.
    ''' </summary>
    Function FilterSentence(Sentence As String, badWords As String(), maxBias As Decimal, minBias As Decimal)
        Dim words = Sentence.Split()
        Dim dict = DefaultDict()

        For wordCount = 0 To words.Length - 1
            ' Comparison uses the normalised form, but a full mask keeps the length of the
            ' original word.
            Dim formattedWord = FormatText(words(wordCount), dict)
            ' Words that normalise to nothing, such as "!?" or the empty pieces between repeated
            ' spaces, are left unchanged.
            If String.IsNullOrEmpty(formattedWord) Then Continue For
            For Each badWord In badWords
                If String.IsNullOrEmpty(badWord) Then Continue For
                Dim biasValue As Decimal
                ' Both sides are lowercased, so the filter ignores letter case.
                biasValue = WordSimilarity(formattedWord.ToLower, badWord.ToLower)
                ' Example: "d0g!" normalises to "dog", which scores 1 against "dog" and becomes
                ' "****".
                If biasValue >= maxBias Then
                    Dim final(words(wordCount).Length - 1) As Char
                    For i = 0 To words(wordCount).Length - 1
                        final(i) = "*"
                    Next
                    words(wordCount) = String.Join("", final)
                    ' Only the first bad word that matches is applied to each word.
                    Exit For
                ElseIf biasValue <= minBias And InStr(formattedWord.ToLower, badWord.ToLower) Then
                    Dim final(badWord.Length - 1) As Char
                    For i = 0 To badWord.Length() - 1
                        final(i) = "*"
                    Next
                    ' The output is built from the normalised word, so disguise characters and
                    ' stripped punctuation do not come back in this case.
                    words(wordCount) = Replace(formattedWord, badWord, String.Join("", final), Compare:=CompareMethod.Text)

                    Exit For
                End If
            Next
        Next

        ' Each whitespace separator comes back as a single space.
        Return String.Join(" ", words)
    End Function
End Module

''' <summary>
''' Draws one player's layered sprite. Every method reads Player(Index) for mount, movement, life
''' and combat state.
''' </summary>
Public Class CharacterSprite
    Implements IDisposable

    Private disposedValue As Boolean
    Public Index As UShort

    Public Sub New(Optional cIndex As UShort = 0)
        Me.Index = cIndex
    End Sub


    ''' <summary>
    ''' Uses the index argument rather than Me.Index. Each later check overrides earlier ones:
    ''' burned beats freezing, which beats poisoned. Flash turns the colour red on top of that, and
    ''' Hide then keeps the RGB values but sets alpha to 100.
    ''' </summary>
    Public Function GetStateColor(index As UShort, state As SpriteStateRec, defaultColor As Color, Optional classDefault As Boolean = False) As Color
        Dim newColor As Color = defaultColor
        If classDefault Then
            ' With classDefault set, races other than 1 start from the player's hair colour
            ' instead of defaultColor.
            If modDataBase.GetPlayerRace(index) <> 1 Then newColor = Player(CInt(index)).GetHairColor
        End If

        With Player(CInt(index))
            If .BuffsEffect.Poisoned Then newColor = getColor.Green
            If .BuffsEffect.Freezing Then newColor = ColorRGBA(135, 135, 255, 255)
            If .BuffsEffect.Burned Then newColor = getColor.Red

            If state.Flash Then newColor = ColorRGBA(255, 0, 0, 255)
            If state.Hide Then newColor = ColorRGBA(newColor.R, newColor.G, newColor.B, 100)
        End With

        Return newColor
    End Function
    Public Structure SpriteStateRec
        Public Flash As Boolean
        Public Hide As Boolean
    End Structure
    ''' <summary>
    ''' Works out the vertical bob (effect) for a layer. Frame is the animation column, taken as
    ''' offset.x / 64. sprEquipType 0 means the body; other values are equipment slots that use the
    ''' breathing offset from modPlayer.
    ''' </summary>
    Public Function GetCharacterPos(sprSize As Vector2, sprPosition As Vector2, sprOffset As Vector2, Optional sprEquipType As Byte = 0) As SpriteStateOffset

        Dim Frame As Byte = sprOffset.x / 64
        Dim yOffset As Byte = 0

        ' While mounted, the rider is drawn 12 pixels higher and always from the first source
        ' column. Columns 1 and 3 bob by 1 pixel.
        If Player(CInt(Me.Index)).Temp.Mount > 0 Then
            sprPosition.y -= 12
            If Frame = 1 Or Frame = 3 Then yOffset = 1
            sprOffset.x = 0
        End If
        If sprEquipType > 0 Then
            If Player(CInt(Me.Index)).Temp.Mount > 0 Then
                If Player(CInt(Me.Index)).Moving Then
                    yOffset = IIf(Frame = 1 Or Frame = 3, 1, 0)
                    ' Armor and helmet layers do not bob while riding in motion.
                    If sprEquipType = modEnumerations.Equipment.Armor Or sprEquipType = modEnumerations.Equipment.Helmet Then yOffset = 0
                Else
                    yOffset = modPlayer.Get_BreathingEffectOffSet(Me.Index, CByte(sprEquipType), Frame)
                End If
            Else
                yOffset = modPlayer.Get_BreathingEffectOffSet(Me.Index, CByte(sprEquipType), Frame)
            End If
        Else
            ' For the body, the idle bob replaces the mounted one only when the player is not
            ' moving, attacking, casting or fishing. A mounted body in motion keeps the bob set
            ' above.
            If Player(CInt(Me.Index)).Moving = False Then
                If Player(CInt(Me.Index)).Attacking = 0 Then
                    If Player(CInt(Me.Index)).SpellBuffer.SpellAnimNum = 0 Then
                        If Player(CInt(Me.Index)).IsFishing = 0 Then
                            If Item(modPlayer.GetPlayerMountSkin(Me.Index)).Int(MyItemInt.Special) = MountTypes.Gryphon Then
                                ' The same bob value applies whichever mount type is used.
                                yOffset = IIf(modGlobals.breathingMove, 1, 0)
                            Else
                                yOffset = IIf(modGlobals.breathingMove, 1, 0)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim spriteData As New SpriteStateOffset

        With spriteData
            .position = sprPosition.Copy
            .offset = sprOffset.Copy
            .size = sprSize.Copy
            .effect = yOffset
        End With

        Return spriteData
    End Function


    ''' <summary>
    ''' Carries a layer's destination position, source offset, frame size and the vertical bob in
    ''' pixels.
    ''' </summary>
    Public Structure SpriteStateOffset
        Public position As Vector2
        Public size As Vector2
        Public offset As Vector2
        Public effect As Byte
    End Structure

    ''' <summary>
    ''' Only body sprites 2 and 6 return a race value (0 and 1). Everything else returns -1, which
    ''' turns off the ears and the race-1 paperdoll adjustment.
    ''' </summary>
    Private Function GetSpriteRace(sprite As UShort) As SByte
        Select Case CInt(sprite)
            Case 2
                Return 0
            Case 6
                Return 1
            Case Else
                Return -1
        End Select
    End Function

    ''' <summary>
    ''' A living player is drawn in two strips: the top 37 pixels with the bob, then the lower 36
    ''' pixels from y+36 without it, so the legs stay still while the upper body moves. Otherwise
    ''' the full frame is drawn in dfColor, and sprColor and the bob are ignored.
    ''' </summary>
    Public Sub Draw(sprite As UShort, sprState As SpriteStateOffset, sprColor As Color)
        Dim gotError As Boolean = True
        Try
            If modGameLogic.NotValid(sprite, GraphicFiles(2).Max) Then Exit Sub

            Dim xFrame As Byte = sprState.offset.x / 64
            Dim yFrame As Byte = sprState.offset.y / 64

            Dim playerDead As Boolean = Player(CInt(Me.Index)).IsAlive
            Select Case playerDead
                ' gotError is always True here, so this case runs when IsAlive is True.
                Case gotError
                    RenderTexture(Tex_Player(CInt(sprite)).body, CInt(sprState.position.x), Int(sprState.position.y + CInt(sprState.effect)),
                                  sprState.offset.x, sprState.offset.y,
                                  sprState.size.x, 37,
                                  sprState.size.x, 37, sprColor,
                                  GameWindow, , , , , , )
                    DrawBody(sprite, New Rectangle(sprState.position.x, (sprState.position.y + 36), sprState.size.x, 36),
                             New Vector2(sprState.offset.x, (sprState.offset.y + 36)), sprColor)
                Case Else
                    RenderTexture(Tex_Player(CInt(sprite)).body, CInt(sprState.position.x), CInt(sprState.position.y),
                                  sprState.offset.x, sprState.offset.y,
                                  sprState.size.x, sprState.size.y,
                                  sprState.size.x, sprState.size.y, dfColor,
                                  GameWindow, , , , , , )
            End Select
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the head frame shifted down by the bob, using the sprite's own source offset and size.
    ''' </summary>
    Public Sub DrawHead(sprite As UShort, sprState As SpriteStateOffset, sprColor As Color)
        RenderTexture(Tex_Player(CInt(sprite)).head, CInt(sprState.position.x), CInt(sprState.position.y + CInt(sprState.effect)),
                      sprState.offset.x, sprState.offset.y,
                      sprState.size.x, sprState.size.y,
                      sprState.size.x, sprState.size.y, sprColor,
                      GameWindow, , , , , , )
    End Sub

    ''' <summary>
    ''' Copies a source rectangle of the body texture at Offset to Rec without a bob. Draw uses it
    ''' for the lower body strip.
    ''' </summary>
    Public Sub DrawBody(sprite As UShort, Rec As Rectangle, Offset As Vector2, Color As Color)
        RenderTexture(Tex_Player(CInt(sprite)).body, Rec.X, Rec.Y,
                      Offset.x, Offset.y,
                      Rec.Width, Rec.Height,
                      Rec.Width, Rec.Height, Color,
                      GameWindow, , , , , , )
    End Sub



    ''' <summary>
    ''' Places hair using the race's paperdoll offset for the current row and column. Paperdoll
    ''' offsets do not apply when sprStatic is set. The hair sheet has one row per facing Frame at
    ''' 64-pixel steps.
    ''' </summary>
    Public Sub DrawHair(sprite As UShort, sprRace As Byte, sprState As SpriteStateOffset, sprColor As Color, Optional sprStatic As Boolean = False, Optional sprBodySprite As UShort = 0, Optional showEars As Boolean = True)
        Dim yAccessoryOffset As Byte
        Dim charSpriteRaceValue As SByte = GetSpriteRace(sprBodySprite)

        If modGameLogic.NotValid(sprite, GraphicFiles(6).Max) Then Exit Sub

        Dim yFrame As Byte = sprState.offset.y / 64
        Dim xFrame As Byte = sprState.offset.x / 64


        Dim Frame As Byte = modPlayer.GetCharacterFramePos(yFrame)
        Dim pos As New Vector2(sprState.position.x, sprState.position.y)
        ' On foot, columns 4 and 14 take the second 64-pixel column of the hair sheet.
        If Player(CInt(Me.Index)).Temp.Mount = 0 Then If xFrame = 4 Or xFrame = 14 Then yAccessoryOffset = 64
        If Not sprStatic Then ' not static image
            If sprRace < 1 And sprRace > 2 Then Exit Sub

            With PaperdollSprite(sprRace).Paperdoll(yFrame)
                If Not IsNothing(.Offset(xFrame)) Then
                    ' Frames 2 and 3 add the x offset, while other frames subtract it, so the
                    ' table's x values are applied in opposite directions.
                    pos.y += .Offset(xFrame).y - 1
                    Select Case Frame
                        Case 2, 3
                            pos.x += .Offset(xFrame).x

                            If sprRace = 3 Then
                                pos.y -= 1
                            Else
                                pos.y += 1

                                ' Frame 2 needs a further 1-pixel correction on columns 10 to 12,
                                ' and column 12 also moves up 1 pixel.
                                If Frame = 2 Then
                                    If xFrame = 10 Then
                                        pos.x -= 1
                                    ElseIf xFrame = 11 Then
                                        pos.x -= 1
                                    ElseIf xFrame = 12 Then
                                        pos.y -= 1
                                        pos.x -= 1
                                    End If
                                End If
                            End If
                        Case Else
                            pos.x -= .Offset(xFrame).x
                    End Select
                End If
            End With

            ' Hair follows the body bob except during an attack.
            If Player(CInt(Me.Index)).Attacking <= 0 Then pos.y += CInt(sprState.effect)
        End If

        ' Ears are drawn only for the two body sprites that GetSpriteRace recognises, taking a
        ' different piece of Tex_Misc(20) for rows 0, 1 and 2. Other rows get no ears.
        If showEars And charSpriteRaceValue > -1 Then
            Select Case yFrame
                Case 0 : Call RenderTexture(Tex_Misc(20), pos.x + 24, pos.y + 16, 0, 0, 15, 5, 15, 5, dfColor, GameWindow) ' south
                Case 1 ' north
                    Call RenderTexture(Tex_Misc(20), pos.x + 28, pos.y + 13, 0, 5, 7, 7, 7, 7, dfColor, GameWindow)
                Case 2 ' east
                    Call RenderTexture(Tex_Misc(20), pos.x + 29, pos.y + 13, 0, 12, 7, 7, 7, 7, dfColor, GameWindow)
            End Select
        End If

        RenderTexture(Tex_Hair(CInt(sprite)),
                      pos.x, pos.y,
                      yAccessoryOffset, (64 * Frame),
                      sprState.size.x, sprState.size.y,
                      sprState.size.x, sprState.size.y, sprColor,
                      GameWindow, , , , , , )
    End Sub

    ''' <summary>
    ''' Draws one equipment layer. Nothing is drawn for an invalid number, an animation of 255, a
    ''' dead player, a width of 0 or a missing texture. A width above 4 means a wide sheet addressed
    ''' by animation column. Otherwise the per-race offset table is used and the source row is Frame
    ''' times the height.
    ''' </summary>
    Public Sub DrawPaperdoll(sprNum As UShort, sprRace As Byte, sprState As SpriteStateOffset, sprAnim As Byte, sprColor As Color, Optional sprPaperdollWidth As Byte = 0, Optional sprBodySprite As UShort = 0)
        Dim xAccessoryOffset As Byte

        Dim charSpriteRaceValue As SByte = GetSpriteRace(sprBodySprite)

        Try
            If modGameLogic.NotValid(sprNum, GraphicFiles(7).Max) Then Exit Sub
            If sprAnim = 255 Then Exit Sub
            If Player(CInt(Me.Index)).IsAlive = False Then Exit Sub
            If sprPaperdollWidth = 0 Then Exit Sub
            If IsNothing(PaperDollGFX(CInt(sprNum))) Then Exit Sub

            Dim pos As New Vector2(sprState.offset.x, sprState.offset.y)
            Dim yFrame As Byte = sprState.offset.y / 64
            Dim rectangle As New Rectangle(sprState.position.x, sprState.position.y, sprState.size.x, sprState.size.y)
            Dim Frame As Byte = modPlayer.GetCharacterFramePos(yFrame)

            If sprPaperdollWidth > 4 Then
                If sprPaperdollWidth = 5 Then sprPaperdollWidth = 4

                ' The source column is anim times texture width divided by column count. For a
                ' 1408-pixel sheet with 22 columns, anim 3 starts at x = 192.
                If sprPaperdollWidth > 21 Then pos.x = sprAnim * (PaperDollGFX(CInt(sprNum)).Size.X / sprPaperdollWidth)

                If Frame = 1 Or Frame = 0 Then If charSpriteRaceValue = 1 Then rectangle.Y -= 1

                ' Item 574 is drawn as 574, 575 or 576 depending on whether pointCount is ".",
                ' another value, or "...".
                If sprNum = 574 Then sprNum += IIf(pointCount = ".", 0, IIf(pointCount = "...", 2, 1))

                RenderTexture(PaperDollGFX(CInt(sprNum)),
                              rectangle.X, rectangle.Y + CInt(sprState.effect),
                              pos.x, pos.y,
                              rectangle.Width, rectangle.Height,
                              rectangle.Width, rectangle.Height, sprColor,
                              GameWindow, , , , , , )
            Else
                If IsNothing(PaperdollSprite(sprRace)) Then Exit Sub
                If IsNothing(PaperdollSprite(sprRace).Paperdoll) Then Exit Sub
                If IsNothing(PaperdollSprite(sprRace).Paperdoll(yFrame)) Then Exit Sub

                ' In columns 4 and 14, a mounted rider uses anim 0. On foot, frames 2 and 3 read
                ' the second 64-pixel source column.
                If sprAnim = 4 Or sprAnim = 14 Then
                    xAccessoryOffset = 0
                    If Frame >= 2 Then
                        If Player(CInt(Me.Index)).Temp.Mount > 0 Then
                            sprAnim = 0
                        Else
                            xAccessoryOffset = 64
                        End If
                    Else
                        If Player(CInt(Me.Index)).Temp.Mount > 0 Then sprAnim = 0
                    End If
                End If

                ' A sheet only 64 pixels wide has a single column. Frames 2 and 3 show nothing for
                ' anims 0, 2 and 3.
                If PaperDollGFX(CInt(sprNum)).Size.X = 64 Then
                    xAccessoryOffset = 0
                    If Frame >= 2 Then If sprAnim = 0 Or sprAnim = 2 Or sprAnim = 3 Then Exit Sub
                End If

                If Not IsNothing(PaperdollSprite(sprRace).Paperdoll(yFrame).Offset(sprAnim)) Then
                    rectangle.X += CInt(PaperdollSprite(sprRace).Paperdoll(yFrame).Offset(sprAnim).x)
                    rectangle.Y += CInt(PaperdollSprite(sprRace).Paperdoll(yFrame).Offset(sprAnim).y)

                    ' Frames 0 and 1 sit 1 pixel higher, and race 3 lifts frames 2 and 3 by
                    ' another 2 pixels.
                    If Frame < 2 Then rectangle.Y -= 1
                    If sprRace = 3 Then If Frame = 3 Or Frame = 2 Then rectangle.Y -= 2

                End If

                RenderTexture(
                                 PaperDollGFX(CInt(sprNum)),
                                 rectangle.X, rectangle.Y + CInt(sprState.effect),
                                 xAccessoryOffset, rectangle.Height * Frame,
                                 rectangle.Width, rectangle.Height,
                                 rectangle.Width, rectangle.Height,
                                 sprColor,
                                 GameWindow)
            End If
        Catch ex As Exception
            Call GetExceptionInfo(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Holds no resources. It only records that disposal has happened, so repeated calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

Public Class NpcSprite

    Public Sub New()

    End Sub

End Class

Public Class ScrollWrapper


    ''' <summary>
    ''' Stores the bounds given to the constructor. Draw currently renders nothing.
    ''' </summary>
    Dim X, Y, Width, Height As Integer


    Public Sub New(X As Integer, Y As Integer, Width As Integer, Height As Integer)
        Me.X = X
        Me.Y = Y
        Me.Width = Width
        Me.Height = Height
    End Sub

    Sub Draw()

    End Sub
End Class

''' <summary>
''' Scroll is the first chat line shown. It stays at 1 or above, and MouseWheel keeps it within the
''' chat buffer.
''' </summary>
Public Class ChatUI

    Public Scroll As Int16
    Public Sub MouseInput(msButton As Byte, msAction As Byte, Optional msWheelDown As Boolean = False)
        Dim dummy As Boolean
        Try
            ' All chat mouse handling is skipped while the chat window is not active.
            If Not OnChat Then Exit Sub

            Select Case msAction
                Case HANDLE_MOUSE_DOWN
                    HandleMouseDownByWindow(UIEnum.CHAT, 50)

                Case HANDLE_MOUSE_UP
                    If msButton = 1 Then
                        ' The loop checks controls 1 to 50 and stops at the first one that reports
                        ' it was handled through dummy.
                        For i = 1 To 50
                            Select Case HandleMouseUpByWindow(UIEnum.CHAT, i, dummy)
                                Case GUIWindow(UIEnum.CHAT).Button(1)
                                    MouseWheel(False)
                                Case GUIWindow(UIEnum.CHAT).Button(2)
                                    MouseWheel(True)
                                ' Buttons 3 to 9 select tabs 0 to 6. Switching to a different tab
                                ' resets scrolling to the first line.
                                Case GUIWindow(UIEnum.CHAT).Button(3) To GUIWindow(UIEnum.CHAT).Button(9)
                                    If i - 3 <> MoveChat Then UI_Chat.Scroll = 1
                                    MoveChat = i - 3
                                    ' The whisper tab clears its unread signal and, if the input
                                    ' is empty, prefills "!" followed by the last whisper target.
                                    If (i - 3) = 6 Then
                                        signalChatWhisper = 0
                                        If String.IsNullOrEmpty(sDialogue) Then
                                            UnicodeText = $"!{PlayerWhisper}"
                                            sDialogue = UnicodeText
                                        End If
                                    End If
                                    If MoveChat = ChatMod.Party Then signalChatParty = 0
                                    If MoveChat = ChatMod.Trade Then signalChatTrade = 0
                                    If MoveChat = ChatMod.Combat Then signalChatCombat = 0
                            End Select
                            If dummy = True Then Exit For
                        Next
                    End If

                Case HANDLE_MOUSE_WHEEL
                    If msButton = 3 Then
                        MouseWheel(msWheelDown)
                    End If
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try
    End Sub

    Private Sub MouseWheel(ByVal isWheelDown As Boolean)
        If isWheelDown Then
            If Scroll > 1 Then Scroll -= 1
        Else
            If (Scroll < 396 And (Scroll + MAX_CHATLINES) <= 400) Then
                If Trim(ShowChat(Scroll + MAX_CHATLINES).Text) <> vbNullString Then
                    Scroll += 1
                End If
            End If
        End If
    End Sub
End Class
