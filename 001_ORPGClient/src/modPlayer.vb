' Holds the client's record of every visible player plus the local player's own inventory, spells,
' quests and other progress, and draws player characters on the map. The Player() array of
' PlayerRec is the shared state: packets fill it, and DrawPlayer reads it every frame. DrawPlayer
' picks a body frame from walking, attack, spell and fishing state, then layers the shadow, the
' ring, the mounts, and the body, head, hair and equipment in a per-direction order. Cash
' equipment replaces normal equipment slot by slot through GetCashEquip, GetPaperdollItem and
' GetPlayerMountSkin. The PlayerRec position and direction setters restart an idle timer, and
' DrawPlayer draws the ring paperdoll only once that timer has run out.
Imports ORPGClient.modUI
Imports ORPGClient.modUI_ItemDescription
Imports SFML.Graphics

Public Module modPlayer
    ''' <summary>
    ''' Declared with upper bound 50, so the array holds 51 names at indices 0 to 50.
    ''' </summary>
    Public PlayerBlocklist(50) As String                                            'lista de bloqueado
    ' Highest friend slot: the buddy list packet carries entries 0 to 50.
    Public Const MAX_FRIENDS As Integer = 50
    ''' <summary>
    ''' Fifty slots, 0 to 49; GetInvItemNum, SetInvItemNum, GetInvItemValue and SetInvItemValue all
    ''' validate the slot against 49 before touching it.
    ''' </summary>
    Public PlayerInv(49) As clsItem.InventorySlot                                                'inventario
    ''' <summary>
    ''' Indices run 0 to 400; the accessors below validate against 400, and GetCashInvItem also
    ''' rejects slot 0.
    ''' </summary>
    Public PlayerCashInv(400) As clsItem.InvItemRec                                                'inventario
    Public PlayerClasses As PlayerClassesRec
    Public PlayerCombo() As PlayerComboRec                                            'combo armas
    ''' <summary>
    ''' Indexed directly by slot in SetPlayerSpell, which does no bounds check, so callers must keep
    ''' the slot within 0 to 42.
    ''' </summary>
    Public PlayerSpells(42) As PlayerSpellRec                                'magias
    Public PlayerSolar() As Integer                                                'Solares
    Public PlayerElement() As PlayerElementRec                                        'elementos de magos
    Public PlayerQuest() As PlayerQuestRec                                            'quests
    ''' <summary>
    ''' Six profession records, indices 0 to 5, each reset through
    ''' PlayerProfessionRec.ClearProfession.
    ''' </summary>
    Public PlayerProfession(5) As PlayerProfessionRec
    Public PlayerPin(50) As Boolean
    Public PlayerCalaveras() As Long
    ''' <summary>
    ''' Per-profession progress; only level, exp, points and times travel through Packet, while
    ''' upgrade and weapon are kept on the client only.
    ''' </summary>
    Public Structure PlayerProfessionRec
        Dim level As Byte
        Dim upgrade() As UShort
        Dim points As UShort
        Dim exp As UInteger
        Dim times As ULong
        Dim weapon As CharProfessionWeapon
        Structure CharProfessionWeapon
            Dim id As UShort
            Dim duration As UInteger
        End Structure
        ''' <summary>
        ''' Resets to a fresh profession: level and points start at 1, not 0, and ten upgrade
        ''' entries (indices 0 to 9) are allocated so later indexing into upgrade cannot hit a
        ''' Nothing array.
        ''' </summary>
        Public Sub ClearProfession()
            Me.level = 1
            Me.points = 1
            ReDim Me.upgrade(9)
            Me.exp = 0
            Me.times = 0
            Me.weapon = New PlayerProfessionRec.CharProfessionWeapon
        End Sub
        ''' <summary>
        ''' The same SPacket call serves both directions, with isSendingPacket passed through, so
        ''' the order of these four lines is the byte layout; reordering them or adding a field
        ''' shifts every later value in the buffer.
        ''' </summary>
        Sub Packet(ByRef buffer As ByteBuffer, Optional ByVal isSendingPacket As Boolean = False)
            With buffer
                .SPacket(Me.level, isSendingPacket)
                .SPacket(Me.exp, isSendingPacket)
                .SPacket(Me.points, isSendingPacket)
                .SPacket(Me.times, isSendingPacket)

            End With

        End Sub
    End Structure

    Public PlayerVars() As Byte

    Public PlayerEmoji() As UShort

    Public PlayerCraft() As PlayerCraftRec
    Public Structure PlayerCraftRec
        Dim active As Boolean
        Dim count As UShort
    End Structure

    Public PlayerCards() As PlayerCardRec
    Public Structure PlayerCardRec
        Dim Level As Byte
    End Structure

    Public PlayerAwards() As PlayerAwardsRec
    Structure PlayerAwardsRec
        Dim Level As Byte
        Dim Count As Integer
        Dim GetDate As String
    End Structure

    Public PlayerMaster() As UShort

    Public PlayerBuffs() As PlayerBuffsRec
    Structure PlayerBuffsRec
        Dim Type As Byte
        Dim spellId As Integer
        Dim Timer As Integer
        Dim Vital As Integer
    End Structure

    Public CPlayer As PlayerLocal

    ''' <summary>
    ''' Builds a fresh PlayerRec that holds only the identity, position and appearance fields of
    ''' Player(Index). Because PlayerRec is a structure, every "Nothing" return becomes a default
    ''' record, so callers that read .dir from a failed lookup get 0 rather than an exception.
    ''' </summary>
    Function GetPlayer(ByVal Index As UShort) As PlayerRec

        Dim playerRecToReturn As PlayerRec = Nothing
        Try

            If Not IsPlaying(Index) Then
                GetPlayer = Nothing
                Exit Function
            End If

            ' The copy is refused unless SelectedChar passes NotValid against 3, even when the
            ' index itself is a valid playing slot.
            If NotValid(SelectedChar, 3) Then
                GetPlayer = Nothing
                Exit Function
            End If

            ' Guards against an unset slot before the With block dereferences it; any other
            ' failure inside the copy is reported by the Catch and also yields Nothing.
            If IsNothing(Player(Index)) Then
                GetPlayer = Nothing
                Exit Function
            End If

            playerRecToReturn = New PlayerRec

            With Player(Index)
                playerRecToReturn.Pos = New Vector2(0, 0)
                playerRecToReturn.name = .GetName
                playerRecToReturn.access = CByte(.GetAccess())
                playerRecToReturn.map = .map
                playerRecToReturn.sex = .GetSex
                playerRecToReturn.class = .GetClass
                playerRecToReturn.AmountOfQuests = .AmountOfQuests
                playerRecToReturn.death = .death
                ' Rebuilds the position from its coordinates instead of assigning .Pos, so the
                ' returned record gets its own Vector2 instance.
                playerRecToReturn.Pos = New Vector2(.Pos.x, .Pos.y)
                playerRecToReturn.dir = .dir
                playerRecToReturn.level = .level
                playerRecToReturn.masteryLevel = .masteryLevel
                playerRecToReturn.sprite = .sprite
                playerRecToReturn.hair = .hair
                playerRecToReturn.HairTint = .HairTint
                playerRecToReturn.sprite.polymorph = .sprite.polymorph
                playerRecToReturn.Pin = .Pin
            End With

            Return playerRecToReturn
        Catch ex As Exception
            GetExceptionInfo(ex, False)
            GetPlayer = Nothing
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Draws a polymorphed player with an NPC sprite sheet. It finds the cell size, picks a column
    ''' from movement and a row from direction, then renders a single cell at the player's screen
    ''' position.
    ''' </summary>
    Public Sub DrawCommonSprite(ByVal playerIndex As UShort, ByVal sprite As UShort, ByVal direction As Byte)
        If NotValid(sprite, GraphicFiles(4).Max) Then Exit Sub

        ' Direction 0 maps to sheet row 3, and any other direction maps to direction minus 1, so
        ' direction 2 draws from row 1.
        Dim frameRow As Byte = IIf(direction = 0, 3, direction - 1)
        Dim frameCol As Byte
        Dim frameSize As Integer
        Dim drawX As Integer
        Dim drawY As Integer
        Dim srcRect As Rectangle
        Dim frameCount As Vector2

        ' Tries cell sizes of 64, 96 and 128 pixels and keeps the first one that divides the
        ' texture width evenly. A 384-pixel-wide sheet stops at 64 (384/64 = 6), and a 288-pixel
        ' sheet skips 64 (4.5) and stops at 96.
        For multiplier As Integer = 2 To 4
            Dim ratio As Double = Tex_Npc(sprite).Size.X / (32 * multiplier)
            If ratio = Int(ratio) Then
                frameSize = 32 * multiplier
                Exit For
            End If
        Next

        ' The column stays 0, the standing frame, until the walk offset passes 8 pixels in the
        ' direction being faced; only then does movement.steps choose the frame.
        Select Case GetPlayer(playerIndex).dir
            Case 0
                If Player(playerIndex).graphics.offset.y > 8 Then frameCol = Player(playerIndex).movement.steps
            Case 1
                If Player(playerIndex).graphics.offset.y < -8 Then frameCol = Player(playerIndex).movement.steps
            Case 2
                If Player(playerIndex).graphics.offset.x > 8 Then frameCol = Player(playerIndex).movement.steps
            Case 3
                If Player(playerIndex).graphics.offset.x < -8 Then frameCol = Player(playerIndex).movement.steps
        End Select

        ' Number of columns and rows on the sheet; a 512x256 texture with 64-pixel cells gives 8
        ' columns and 4 rows.
        frameCount = New Vector2(CInt(Tex_Npc(sprite).Size.X / frameSize), CInt(Tex_Npc(sprite).Size.Y / frameSize))

        ' Sheets with more than 7 columns are shifted 12 pixels left and narrower ones 21 pixels,
        ' to line the sprite up with the tile.
        If frameCount.x > 7 Then
            drawX = GetPlayerScreenX(playerIndex, Tex_Npc(sprite)) - 12
        Else
            drawX = GetPlayerScreenX(playerIndex, Tex_Npc(sprite)) - 21
        End If
        drawY = GetPlayerScreenY(playerIndex, Tex_Npc(sprite))

        ' Source cell in pixels. With the 8x4 sheet above, column 2 and row 1 give the rectangle
        ' (128, 64, 64, 64).
        srcRect = New Rectangle(CInt(frameCol * (Tex_Npc(sprite).Size.X / frameCount.x)), CInt(frameRow * (Tex_Npc(sprite).Size.Y / frameCount.y)), CInt(Tex_Npc(sprite).Size.X / frameCount.x), CInt(Tex_Npc(sprite).Size.Y / frameCount.y))

        RenderTexture(Tex_Npc(sprite), ConvertMapX(drawX), ConvertMapY(drawY), srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcRect.Width, srcRect.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
    End Sub

    ''' <summary>
    ''' Renders one player for the current frame. It works out the body frame (anim) and sheet row
    ''' (spriteRow), then draws in layers: shadow, idle ring, rear mount, shield effect behind, body
    ''' or dead sprite, equipment in direction order, tile marker, front mount and cape, trap,
    ''' shield effect in front, and the block marker.
    ''' </summary>
    Public Sub DrawPlayer(ByVal playerIndex As UShort)
        Dim anim As Byte
        Dim spriteRow As Integer
        Dim paperdollAnim As Long
        Dim clearSpell As Boolean
        Dim hairId As UShort
        Dim isFrontMount As Boolean
        Dim mountOffsetA As SByte
        Dim mountOffsetB As SByte

        Try
            ' A polymorphed player is drawn entirely by DrawCommonSprite. Mounts, paperdolls,
            ' traps and the block marker are all skipped in that case.
            If Player(playerIndex).GetPolymorph() > 0 Then
                DrawCommonSprite(playerIndex, Player(playerIndex).GetPolymorph(), GetPlayer(playerIndex).dir)
                Exit Sub
            End If

            Dim screenX As Integer
            Dim screenY As Integer
            Dim attackElapsed As Long
            Dim spellDuration As Long
            Dim spellAnimNum As Long
            Dim spriteNum As Integer
            Dim spellAnim As Integer
            Dim attackSpeed As Long
            Dim spellElapsed As Long
            Dim srcRect As Rectangle
            Dim itemId As UShort
            Dim mountSprite As UShort
            Dim weaponId As UShort
            Dim playerPos As Vector2
            Dim spriteState As CharacterSprite.SpriteStateRec
            Dim nextX As Integer
            Dim nextY As Integer
            Dim equipSlot As Byte
            Dim race As Byte
            Dim paperdollFrame As Byte
            ' Direction is read once through GetPlayer. If that lookup fails, the default record
            ' makes the facing 0.
            Dim facing As Byte = GetPlayer(playerIndex).dir

            playerPos = New Vector2(GetPlayerX(playerIndex), GetPlayerY(playerIndex))
            weaponId = Player(playerIndex).GetEquipmentId(Equipment.Weapon)

            Dim mountColor As Color
            Dim mountSkin As UShort
            Dim destRect As Rectangle

            race = GetPlayerRace(playerIndex, "")
            ' Dead players always use body sprite 7 instead of their own sprite, and the NotValid
            ' check below runs on whichever sprite was chosen.
            spriteNum = IIf(Player(playerIndex).IsAlive(), Player(playerIndex).GetSprite(), 7)
            If NotValid(spriteNum, GraphicFiles(2).Max) Then Exit Sub
            If IsPlayerHidden(playerIndex) Then Exit Sub

            ' Attack cycle length in milliseconds: the weapon's Speed plus 50, or 1000 when no
            ' weapon is equipped. A weapon with Speed 600 gives 650 ms; the attack frames show for
            ' the first half, 325 ms, and classes 1, 2 and 4 clear the attack once the full 650 ms
            ' has passed.
            attackSpeed = IIf(weaponId > 0, Item(weaponId).Speed + 50L, 1000)
            spellDuration = 1000

            ' Base frame from the step counter: step 3 gives frame 0 and step 1 gives frame 2. Any
            ' other step value leaves the Byte at its default of 0.
            If Player(playerIndex).movement.steps = 3 Then
                anim = 0
                paperdollAnim = 0
            ElseIf Player(playerIndex).movement.steps = 1 Then
                anim = 2
                paperdollAnim = 2
            End If

            ' An active magic shield overrides the walking base with frame 4, but the attack,
            ' spell and fishing checks further down can still replace it.
            If Player(playerIndex).MagicShield.status Then
                anim = 4
                paperdollAnim = 4
            End If

            With Player(playerIndex)
                ' While within half the attack cycle, the attack animation chooses the frame.
                ' Elapsed time is counted from 50 ms after the stored attack tick, matching the 50
                ' ms added to the weapon speed.
                If .timer.attacking + attackSpeed / 2 > GetTickCount() Then
                    If .Attacking > 0 Then
                        attackElapsed = GetTickCount() - (.timer.attacking + 50)
                        If .IsAlive() Then
                            anim = GetCharAnimation(.Attacking, attackElapsed, False)
                            paperdollAnim = GetPaperdollAnimation(.Attacking, attackElapsed)
                        End If
                    End If
                Else
                    ' Outside an attack, the walking frame is used only after the offset passes 8
                    ' pixels in the facing direction, the same rule DrawCommonSprite uses.
                    Select Case GetPlayer(playerIndex).dir
                        Case 0
                            If .graphics.offset.y > 8 Then
                                anim = .movement.steps
                                paperdollAnim = anim
                            End If
                        Case 1
                            If .graphics.offset.y < -8 Then
                                anim = .movement.steps
                                paperdollAnim = anim
                            End If
                        Case 2
                            If .graphics.offset.x > 8 Then
                                anim = .movement.steps
                                paperdollAnim = anim
                            End If
                        Case 3
                            If .graphics.offset.x < -8 Then
                                anim = .movement.steps
                                paperdollAnim = anim
                            End If
                    End Select
                End If

                Select Case .GetClass()
                    Case 1, 2, 4
                        ' Only classes 1, 2 and 4 have their attack state cleared here, after a
                        ' full attackSpeed has elapsed; other classes keep Attacking until
                        ' something else resets it.
                        If .timer.attacking + attackSpeed < GetTickCount() Then
                            .Attacking = 0
                            .timer.attacking = 0
                        End If
                End Select
            End With

            ' Facing to body-sheet row: 0 to row 3, 1 to row 0, 2 to row 1, 3 to row 2. This is
            ' the same mapping DrawCommonSprite computes arithmetically.
            Select Case facing
                Case 0
                    spriteRow = 3
                Case 3
                    spriteRow = 2
                Case 1
                    spriteRow = 0
                Case 2
                    spriteRow = 1
            End Select

            If Player(playerIndex).SpellBuffer.SpellAnim > 0 Then
                ' A spell animation runs for half of spellDuration, 500 ms, counted from
                ' SpellTimer; after that the buffer is marked for clearing.
                If Player(playerIndex).SpellBuffer.SpellTimer + spellDuration / 2 > GetTickCount() Then
                    spellElapsed = GetTickCount() - Player(playerIndex).SpellBuffer.SpellTimer
                    spellAnim = Player(playerIndex).SpellBuffer.SpellAnim
                    If spellAnim > 0 Then
                        anim = GetCharAnimation(spellAnim, spellElapsed, True)
                        paperdollAnim = GetPaperdollAnimation(spellAnim, spellElapsed)
                        spellAnimNum = Player(playerIndex).SpellBuffer.SpellAnimNum
                        ' The listed animation numbers keep the facing row. Every other number
                        ' lets GetLeftAnim pick the row from the spell and the elapsed time.
                        Select Case spellAnimNum
                            Case 0, 1, 2, 4, 5, 8, 9, 10, 11, 12, 16, 19, 20
                            Case Else
                                spriteRow = GetLeftAnim(spellAnim, spellElapsed, playerIndex)
                        End Select
                        ' A frame of 255 from GetCharAnimation marks the end of the spell
                        ' animation, so the body returns to frame 0 and the buffer is cleared in
                        ' this same call.
                        If anim = 255 Then
                            anim = 0
                            clearSpell = True
                        End If
                    End If
                Else
                    clearSpell = True
                End If
            End If

            With Player(playerIndex).SpellBuffer
                ' Clearing resets all four buffer fields together. For the local player it also
                ' drops CastNow, so its value always follows the buffer.
                If clearSpell Then
                    .SpellAnim = 0
                    .SpellBoom = False
                    .SpellTimer = 0
                    .SpellAnimNum = 0
                    If playerIndex = MyIndex Then CastNow = False
                End If
            End With

            ' Fishing is checked after the attack and spell logic, so it overrides them: classes 1
            ' and 3 use frame 7, class 2 uses 16, and class 4 uses 17. Other classes keep the
            ' frame chosen earlier.
            If Player(playerIndex).IsFishing > 0 Then
                Select Case Player(playerIndex).GetClass()
                    Case 1, 3
                        anim = 7
                        paperdollAnim = 7
                    Case 2
                        anim = 16
                        paperdollAnim = 16
                    Case 4
                        anim = 17
                        paperdollAnim = 17
                End Select
            End If

            ' The body sheet is 21 columns by 4 rows. A 1344x256 sheet gives 64x64 cells, so frame
            ' 4 on row 2 reads (256, 128, 64, 64).
            srcRect = New Rectangle(CInt(anim * (Tex_Player(spriteNum).body.Size.X / 21)), CInt(spriteRow * (Tex_Player(spriteNum).body.Size.Y / 4)), CInt(Tex_Player(spriteNum).body.Size.X / 21), CInt(Tex_Player(spriteNum).body.Size.Y / 4))
            screenX = GetPlayerScreenX(playerIndex, Tex_Player(spriteNum).body)
            screenY = GetPlayerScreenY(playerIndex, Tex_Player(spriteNum).body)

            ' Dead players get no shadow.
            If Player(playerIndex).IsAlive() Then DrawShadow(1, spriteNum, playerIndex, New Vector2(screenX, screenY), srcRect, 25)

            ' Once the flash deadline has passed, both the deadline and the flash flag are zeroed,
            ' so the flash tint stops on this frame.
            If GetTickCount() > Player(playerIndex).timer.flashing Then
                Player(playerIndex).timer.flashing = 0
                Player(playerIndex).animation.flash = 0
            End If

            ' These two flags feed GetStateColor for the body, head, hair and paperdoll layers.
            ' Hide makes those layers translucent.
            spriteState.Flash = CBool(Player(playerIndex).animation.flash)
            spriteState.Hide = Player(playerIndex).timer.hide > 0

            ' The ring is drawn only after the idle deadline has passed. SetDir, SetX and SetY
            ' push that deadline 10 seconds ahead, so a player must stand still that long before
            ' the ring appears.
            If GetTickCount() > Player(playerIndex).equipment.idle.timer Then
                Dim ringId As UShort = GetPlayerCashEquipment(playerIndex, CashEquipment.Ring)
                ' Extra vertical shift from the ring item's animation setting in Int(18) and the
                ' current idle frame. With the flotation setting, frame 2 lifts the ring 4 pixels.
                Dim ringOffsetY As Integer = Player(playerIndex).equipment.idle.GetPaperdollAnimationOffset(Item(ringId).Int(18)).y
                ' The ring sheet row comes from GetCharacterFramePos(spriteRow) times 64. The ring
                ' drops 1 pixel on body columns 1 and 3 (srcRect.X of 64 or 192).
                RenderTexture(PaperDollGFX(Item(ringId).Paperdoll.sprite), ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y - 44 + IIf(srcRect.X / 64 = 1 Or srcRect.X / 64 = 3, 1, 0) + ringOffsetY, 0, GetCharacterFramePos(spriteRow) * 64, 64, 64, 64, 64, IIf(Player(playerIndex).timer.hide > 0, ColorRGBA(255, 255, 255, 150), dfColor), GameWindow, 0, False, False, 0, False, Flip.Normal)
            End If

            ' The mount tint comes from the string in the mount skin item's stringList(1). Its
            ' alpha drops to 150 while the player is hidden, matching the other translucent
            ' layers.
            mountSkin = GetPlayerMountSkin(playerIndex)
            mountColor = ConvStringToRGBA(Item(mountSkin).stringList(1))
            mountColor = IIf(Player(playerIndex).timer.hide > 0, ColorRGBA(mountColor.R, mountColor.G, mountColor.B, 150), mountColor)

            ' Rear mount layer, drawn before the body so the rider covers it. Only the listed item
            ' ids have a rear layer here; 1036 always uses mount texture 37, while the others use
            ' their paperdoll sprite plus one.
            If Player(playerIndex).IsAlive() And Player(playerIndex).Temp.Mount > 0 Then
                itemId = GetPlayerMountSkin(playerIndex)
                Select Case itemId
                    Case 1036
                        Dim mountFrameBack As Integer
                        ' Int(18) chooses an idle variant: 1 follows menuShowLine and 2 follows
                        ' breathingMove, each only while the player stands still. A value of 64
                        ' moves the source one cell to the right.
                        Select Case Item(itemId).Int(18)
                            Case 1
                                mountFrameBack = IIf(menuShowLine = "l" And Not Player(playerIndex).Moving, 64, 0)
                            Case 2
                                mountFrameBack = IIf(breathingMove And Not Player(playerIndex).Moving, 64, 0)
                            Case Else
                                mountFrameBack = 0
                        End Select
                        ' The mount sheet's column copies the body's column when it is 3 or less
                        ' (srcRect.X / 64 up to 3). Later body columns fall back to column 0.
                        RenderTexture(Tex_Mount(37).sprite, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y - 43, IIf(srcRect.X / 64 > 3, 0, srcRect.X) + mountFrameBack, srcRect.Y, 64, 64, 64, 64, mountColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    Case 710, 1188, 1190, 1906
                        RenderTexture(Tex_Mount(Item(itemId).Paperdoll.sprite + 1).sprite, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y - 43, IIf(srcRect.X / 64 > 3, 0, srcRect.X), srcRect.Y, 64, 64, 64, 64, mountColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End Select
            End If

            ' The shield effect is drawn twice: with False before the body and with True after the
            ' front mount, so it can show both behind and in front of the character.
            If Player(playerIndex).MagicShield.status Then DrawAnimDefensa(playerIndex, screenX, screenY, False)

            destRect = New Rectangle(ConvertMapX(screenX), ConvertMapY(screenY), srcRect.Width, srcRect.Height)

            ' Dead players are drawn as a single body image with the default colour. No equipment,
            ' hair or state tint is applied.
            Select Case Player(playerIndex).IsAlive()
                Case False
                    Dim deadSprite As New CharacterSprite(playerIndex)
                    deadSprite.Draw(spriteNum, deadSprite.GetCharacterPos(New Vector2(destRect.Width, destRect.Height), New Vector2(destRect.X, destRect.Y), New Vector2(srcRect.X, srcRect.Y), 0), dfColor)
                    deadSprite = Nothing
                Case True
                    ' Walks slots 1 to 16 in the order PaperdollList gives for this facing, so
                    ' layering changes with direction. The body and head are drawn at the point
                    ' where their listed slot comes up in that order.
                    For slot As Integer = 1 To 16
                        itemId = GetPaperdollItem(playerIndex, PaperdollList(GetSpriteDir(spriteRow)).Item(slot), False)
                        equipSlot = GetItemEquipment(itemId)

                        If PaperdollList(GetSpriteDir(spriteRow)).Body = slot Then
                            Dim bodySprite As New CharacterSprite(playerIndex)
                            bodySprite.Draw(spriteNum, bodySprite.GetCharacterPos(New Vector2(destRect.Width, destRect.Height), New Vector2(destRect.X, destRect.Y), New Vector2(srcRect.X, srcRect.Y), 0), bodySprite.GetStateColor(playerIndex, spriteState, dfColor, True))
                            bodySprite = Nothing
                        End If

                        If PaperdollList(GetSpriteDir(spriteRow)).Head = slot Then
                            Dim headSprite As New CharacterSprite(playerIndex)
                            headSprite.DrawHead(spriteNum, headSprite.GetCharacterPos(New Vector2(destRect.Width, destRect.Height), New Vector2(destRect.X, destRect.Y), New Vector2(srcRect.X, srcRect.Y), 0), headSprite.GetStateColor(playerIndex, spriteState, dfColor, False))
                            ' Races 3 and 2 get fixed hair ids that depend on sex. Other races
                            ' start from 0, since hairId is only initialised once per call.
                            If GetPlayerRace(playerIndex, "") = 3 Then
                                hairId = IIf(Player(playerIndex).GetSex() = 0, 70, 73)
                            ElseIf GetPlayerRace(playerIndex, "") = 2 Then
                                hairId = IIf(Player(playerIndex).GetSex() = 0, 72, 71)
                            End If
                            ' The player's own hair replaces the race hair unless the worn helmet
                            ' has isHair above 0. With such a helmet on, a race other than 2 or 3
                            ' gets no hair at all, since hairId stays 0.
                            If Not (Item(GetPaperdollItem(playerIndex, Equipment.Helmet, False)).isHair > 0) Then hairId = Player(playerIndex).GetHair()
                            ' The last argument tells DrawHair whether the id drawn is the
                            ' player's own hair rather than a race default.
                            If hairId > 0 Then headSprite.DrawHair(hairId, race, headSprite.GetCharacterPos(New Vector2(destRect.Width, destRect.Height), New Vector2(destRect.X, destRect.Y), New Vector2(srcRect.X, srcRect.Y), 0), headSprite.GetStateColor(playerIndex, spriteState, Player(playerIndex).GetHairColor(), False), False, spriteNum, hairId = Player(playerIndex).GetHair())
                            headSprite = Nothing
                        End If

                        ' When mounted, weapon and shield layers are skipped. The cape is also
                        ' skipped on one row: row 3 when its paperWidth exceeds 4, otherwise row
                        ' 0.
                        If Item(itemId).Paperdoll.sprite > 0 Then
                            If Player(playerIndex).Temp.Mount > 0 Then
                                If equipSlot = Equipment.Cape And srcRect.Y / 64 = IIf(Item(itemId).paperWidth > 4, 3, 0) Then Continue For
                                If equipSlot = Equipment.Shield Or equipSlot = Equipment.Weapon Then Continue For
                            End If
                            ' Items of Type 1 use the separately tracked paperdoll frame, and
                            ' everything else follows the body frame. A Tool value of 6 forces the
                            ' paperdoll width to 5.
                            paperdollFrame = IIf(Item(itemId).Type = 1, paperdollAnim, anim)
                            Dim paperdollSprite As New CharacterSprite(playerIndex)
                            paperdollSprite.DrawPaperdoll(Item(itemId).Paperdoll.sprite, race, paperdollSprite.GetCharacterPos(New Vector2(destRect.Width, destRect.Height), New Vector2(destRect.X, destRect.Y), New Vector2(srcRect.X, srcRect.Y), GetItemEquipment(itemId)), paperdollFrame, paperdollSprite.GetStateColor(playerIndex, spriteState, dfColor, False), IIf(Item(itemId).Tool = 6, 5, Item(itemId).paperWidth), spriteNum)
                            paperdollSprite = Nothing
                        End If
                    Next
            End Select

            ' AutoTarget holds this player's screen position only while they are the hunter
            ' target. Every other player is reset to (0, 0) each frame.
            Player(playerIndex).AutoTarget = IIf(PlayerClasses.Hunter.Target = playerIndex, New Vector2(screenX, screenY), New Vector2(0, 0))

            ' For the local player only, the tile directly ahead is found through
            ' SetRealDirection. If that tile has Type 8 and Data2 equal to 1, an animated marker
            ' is drawn. Developers (access 4) with debug enabled also see the tile's Data1 value.
            If playerIndex = MyIndex Then
                nextX = playerPos.x
                nextY = playerPos.y
                SetRealDirection(GetPlayer(playerIndex).dir, nextX, nextY)
                If Not playerPos.x = nextX Or Not playerPos.y = nextY Then
                    If IsValidMapPoint(nextX, nextY) Then
                        With Map.Tile(nextX, nextY)
                            If .Type = 8 And .Data2 = 1 Then
                                RenderTexture(Tex_MapAnim(36 + GetClientLanguage()), ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 13, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y + 24, animTexture(58, 232, Timer(22)), 0, 58, 41, 58, 41, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                If Player(playerIndex).access = 4 And Options.Debug Then
                                    DrawFonte(CStr(.Data1), dfColor, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 13, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y + 45 + GetBreathEffect(playerIndex, Equipment.Cape), 0, GameWindow, False, 1, 0, 0, 1.0F)
                                End If
                            End If
                        End With
                    End If
                End If
            End If

            ' Front mount layer, drawn after the body. Sprite 34 is held back until after the cape
            ' so it covers everything. Other sprites draw here, with small per-direction vertical
            ' nudges for 42 and for 44, 50 and 74.
            If Player(playerIndex).IsAlive() And Player(playerIndex).Temp.Mount > 0 Then
                itemId = GetPlayerMountSkin(playerIndex)
                mountSprite = Item(itemId).Paperdoll.sprite
                If Not NotValid(mountSprite, GraphicFiles(31).Max) Then
                    Dim mountFrame As Integer
                    Dim mountOffset As New Vector2(Item(itemId).Paperdoll.offset.x, Item(itemId).Paperdoll.offset.y)

                    Select Case Item(itemId).Int(18)
                        Case 1
                            mountFrame = IIf(menuShowLine = "l" And Not Player(playerIndex).Moving, 64, 0)
                        Case 2
                            mountFrame = IIf(breathingMove And Not Player(playerIndex).Moving, 64, 0)
                        Case Else
                            mountFrame = 0
                    End Select

                    If mountSprite = 34 Then isFrontMount = True

                    If Not isFrontMount Then
                        Select Case mountSprite
                            Case 42
                                ' For sprite 42, directions 2 and 3 shift it 4 pixels down and
                                ' direction 0 shifts it 5; direction 1 gets no shift.
                                If GetPlayer(playerIndex).dir = 2 Or GetPlayer(playerIndex).dir = 3 Then mountOffsetA = 4
                                If GetPlayer(playerIndex).dir = 0 Then mountOffsetA = 5
                                RenderTexture(Tex_Mount(mountSprite).sprite, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y - 43 + mountOffsetA, IIf(srcRect.X / 64 > 3, 0, srcRect.X) + mountFrame, srcRect.Y, 64, 64, 64, 64, mountColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            Case 44, 50, 74
                                If GetPlayer(playerIndex).dir = 2 Or GetPlayer(playerIndex).dir = 3 Then mountOffsetB = 4
                                If GetPlayer(playerIndex).dir = 0 Then mountOffsetB = 3
                                If GetPlayer(playerIndex).dir = 1 Then mountOffsetB = 3
                                RenderTexture(Tex_Mount(mountSprite).sprite, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y - 43 + mountOffsetB, IIf(srcRect.X / 64 > 3, 0, srcRect.X) + mountFrame, srcRect.Y, 64, 64, 64, 64, mountColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            Case Else
                                ' Generic mounts use the item's paperdoll offset, and also its
                                ' paperWidth as an extra vertical shift. The optional hover
                                ' overlay is drawn with the default colour, so it ignores the
                                ' mount tint and hide alpha.
                                RenderTexture(Tex_Mount(mountSprite).sprite, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16 + mountOffset.x, ConvertMapY(playerPos.y * 32) + (Player(playerIndex).graphics.offset.y - 43) + Item(itemId).paperWidth + mountOffset.y, IIf(srcRect.X / 64 > 3, 0, srcRect.X) + mountFrame, srcRect.Y, 64, 64, 64, 64, mountColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                If Not IsNothing(Tex_Mount(mountSprite).hover) Then
                                    RenderTexture(Tex_Mount(mountSprite).hover, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16 + mountOffset.x, ConvertMapY(playerPos.y * 32) + (Player(playerIndex).graphics.offset.y - 43) + Item(itemId).paperWidth + mountOffset.y, IIf(srcRect.X / 64 > 3, 0, srcRect.X) + mountFrame, srcRect.Y, 64, 64, 64, 64, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                                End If
                        End Select
                    End If

                    ' When facing direction 0 while mounted, the cape is drawn again over the
                    ' mount. A cash cape takes precedence over the normal one.
                    Select Case GetPlayer(playerIndex).dir
                        Case 0
                            itemId = IIf(GetPlayerCashEquipment(playerIndex, CashEquipment.Cape) > 0, GetPlayerCashEquipment(playerIndex, CashEquipment.Cape), GetPlayerEquip(playerIndex, Equipment.Cape).num)
                            If itemId > 0 Then
                                Dim capeSprite As UShort = Item(itemId).Paperdoll.sprite
                                ' Cape sprite 574 switches between 574, 575 and 576 with the
                                ' pointCount text: "." adds 0, "..." adds 2, and anything else
                                ' adds 1.
                                If capeSprite = 574 Then capeSprite = capeSprite + IIf(pointCount = ".", 0, IIf(pointCount = "...", 2, 1))
                                RenderTexture(PaperDollGFX(capeSprite), ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + Player(playerIndex).graphics.offset.y - 44 + IIf(srcRect.X / 64 = 1 Or srcRect.X / 64 = 3, 1, 0), 0, srcRect.Y, 64, 64, 64, 64, IIf(Player(playerIndex).timer.hide > 0, ColorRGBA(255, 255, 255, 150), dfColor), GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End If
                    End Select

                    If isFrontMount Then
                        RenderTexture(Tex_Mount(mountSprite).sprite, ConvertMapX(playerPos.x * 32) + Player(playerIndex).graphics.offset.x - 16, ConvertMapY(playerPos.y * 32) + (Player(playerIndex).graphics.offset.y - 43), IIf(srcRect.X / 64 > 3, 0, srcRect.X) + mountFrame, srcRect.Y, 64, 64, 64, 64, mountColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    End If
                End If
            End If

            ' The trap overlay shows until its duration tick passes, and only for a sprite id from
            ' 1 up to the projectile graphics maximum. It always reads the 32x32 cell in the
            ' second column (x = 32).
            If Player(playerIndex).Trapped.Duration > GetTickCount() Then
                If Player(playerIndex).Trapped.Sprite > 0 And Player(playerIndex).Trapped.Sprite <= GraphicFiles(21).Max Then
                    RenderTexture(Tex_Projectil(Player(playerIndex).Trapped.Sprite), ConvertMapX(screenX) + 16, ConvertMapY(screenY) + 28, 32, 0, 32, 32, 32, 32, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End If
            End If

            If Player(playerIndex).MagicShield.status Then DrawAnimDefensa(playerIndex, screenX, screenY, True)

            ' Other players on the block list get a marker beside their sprite, placed 12 pixels
            ' lower when they are not mounted.
            If Not playerIndex = MyIndex Then
                If IsPlayerBlocked(Player(playerIndex).GetName(), False) Then
                    RenderTexture(Tex_UI(174).graphic.texture, ConvertMapX(screenX) + 36, ConvertMapY(screenY) + IIf(Player(playerIndex).Temp.Mount > 0, 0, 12), 4, 5, 16, 14, 24, 21, dfColor, GameWindow, 0, False, False, 0, True, Flip.Normal)
                End If
            End If

        Catch ex As NullReferenceException
        Catch ex As Exception
            ' Null references are swallowed by the empty catch above without any report. Only
            ' other exceptions are reported here.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' A cash mount replaces the mount in Temp.Mount. A result of 0 means neither is set.
    ''' </summary>
    Public Function GetPlayerMountSkin(ByVal Index As Integer) As Integer
        If GetPlayerCashEquipment(Index, CashEquipment.Mount) > 0 Then
            Return GetPlayerCashEquipment(Index, CashEquipment.Mount)
        Else
            Return Player(Index).Temp.Mount
        End If
    End Function

    ''' <summary>
    ''' Translates a normal equipment slot into its cash equipment slot. Slots with no cash
    ''' equivalent, such as Necklace, Earring, Stringuer and Belt, return 0.
    ''' </summary>
    Public Function GetCashEquip(ByVal slotnum As Byte) As CashEquipment
        Select Case slotnum
            Case Equipment.Cape
                Return CashEquipment.Cape
            Case Equipment.Helmet
                Return CashEquipment.Hat
            Case Equipment.Armor
                Return CashEquipment.Top
            Case Equipment.Legs
                Return CashEquipment.Bottom
            Case Equipment.Mask
                Return CashEquipment.Face
            Case Equipment.Shoes
                Return CashEquipment.Shoes
            Case Equipment.Weapon
                Return CashEquipment.Weapon
            Case Equipment.Shield
                Return CashEquipment.Shield
            Case Equipment.Glove
                Return CashEquipment.Gloves
            Case Equipment.Shoulder
                Return CashEquipment.Neck
            Case Equipment.Ring
                Return CashEquipment.Ring
            Case Equipment.Mount
                Return CashEquipment.Mount
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Reads an equipment id from the given arrays instead of a Player record. The first group of
    ''' slot numbers prefers the cash entry when it is non-zero. The second group reads only the
    ''' normal array and returns Nothing when the index is beyond that array. Any other slot number
    ''' returns Nothing.
    ''' </summary>
    Public Function NewGetPaperdollPlayerInfo(ByVal _equipment() As clsItem.InventorySlot, ByVal _cashEquipment() As clsItem.InvItemRec,
                                               ByVal equipmentIndex As UShort) As Object

        Try

            Select Case equipmentIndex
                Case 1, 2, 3, 4, 6, 7, 8, 10, 11, 12, 15
                    If _cashEquipment(GetCashEquip(equipmentIndex)).num > 0 Then
                        Return _cashEquipment(GetCashEquip(equipmentIndex)).num
                    Else
                        Return _equipment(equipmentIndex).id
                    End If
                Case 5, 9, 13, 14
                    Try
                        Return _equipment(equipmentIndex).id
                    Catch ex As IndexOutOfRangeException
                        Return Nothing
                    End Try
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 1 while breathingMove is set and the player is standing, not attacking, not casting
    ''' and not fishing. Otherwise, or for equipment types outside the list, it returns 0, the
    ''' function's default.
    ''' </summary>
    Public Function GetBreathEffect(ByVal playerIndex As Integer, ByVal equipType As Equipment) As Integer

        With Player(playerIndex)

            Select Case equipType
                Case Equipment.Weapon, Equipment.Helmet, Equipment.Shield, Equipment.Cape, Equipment.Shoulder, Equipment.Mount, Equipment.Mask, Equipment.Armor
                    If Not .Moving Then
                        If .Attacking = 0 AndAlso .SpellBuffer.SpellAnimNum = 0 AndAlso .IsFishing = 0 Then
                            If breathingMove Then
                                GetBreathEffect += 1
                            End If
                        End If
                    End If
            End Select
        End With

    End Function

    ''' <summary>
    ''' Tool values 4, 5, 6, 8 and 9 count as tools.
    ''' </summary>
    Public Function IsTool(ByVal toolType As Tool) As Boolean
        Select Case toolType
            Case 4 To 6, 8, 9
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Picks the item id whose paperdoll is shown in a slot. With CharInfo False it reads the live
    ''' Player record, and a cash item wins except on the weapon slot when the real weapon is a
    ''' tool, so a tool always shows. With CharInfo True it reads CharData, where an Invisible flag
    ''' makes the cash entry win even when it is 0, which hides the slot. Mount and unlisted slots
    ''' return 0.
    ''' </summary>
    Public Function GetPaperdollItem(ByVal index As UShort, ByVal Order As Equipment, Optional ByVal CharInfo As Boolean = False) As UShort
        Try
            Select Case Order
                Case Equipment.Mask, Equipment.Cape, Equipment.Helmet, Equipment.Shoulder, Equipment.Weapon, Equipment.Armor, Equipment.Shield, Equipment.Ring, Equipment.Legs, Equipment.Glove, Equipment.Shoes
                    Select Case CharInfo
                        Case False
                            If GetPlayerCashEquipment(index, GetCashEquip(Order)) > 0 Then
                                If Order = Equipment.Weapon Then
                                    If Not IsTool(Item(Player(index).GetEquipmentId(Order)).Tool) Then
                                        Return GetPlayerCashEquipment(index, GetCashEquip(Order))
                                    End If
                                Else
                                    Return GetPlayerCashEquipment(index, GetCashEquip(Order))
                                End If
                            End If
                            Return Player(index).GetEquipmentId(Order)
                        Case True
                            If CharData(index).CashEquip(GetCashEquip(Order)) > 0 Or CharData(index).Invisible(GetCashEquip(Order)) Then
                                Return CharData(index).CashEquip(GetCashEquip(Order))
                            End If
                            Return CharData(index).Equip(Order)
                    End Select
                Case Equipment.Necklace, Equipment.Earring, Equipment.Stringuer, Equipment.Belt
                    ' These four slots have no cash counterpart and read only the normal
                    ' equipment. An index outside the equipment array returns 0.
                    Try
                        If CharInfo Then
                            Return CharData(index).Equip(Order)
                        End If
                        Return Player(index).GetEquipmentId(Order)
                    Catch ex As IndexOutOfRangeException
                        Return 0
                    End Try
                Case Equipment.Mount
                    Return 0
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Vertical breathing offset of 0 or 1 for an equipment layer, under the same idle conditions
    ''' as GetBreathEffect. Weapon and shield lose the offset while a normal mount is equipped. A
    ''' mount skin with Int(18) = 2 restores it afterwards, because that check runs last.
    ''' </summary>
    Public Function Get_BreathingEffectOffSet(ByVal Index As Integer, ByVal equipSlot As Equipment, Optional ByVal sprFrame As Byte = 0) As Byte
        Try
            Select Case equipSlot
                Case Equipment.Mask, Equipment.Cape, Equipment.Helmet, Equipment.Shoulder, Equipment.Weapon, Equipment.Armor, Equipment.Shield, Equipment.Mount
                    If Not Player(Index).Moving AndAlso Player(Index).Attacking = 0 AndAlso Player(Index).SpellBuffer.SpellAnimNum = 0 Then
                        If Player(Index).IsFishing = 0 Then
                            Get_BreathingEffectOffSet = IIf(breathingMove, 1, 0)
                            If equipSlot = Equipment.Weapon Or equipSlot = Equipment.Shield Then
                                If Player(Index).GetEquipmentId(Equipment.Mount) > 0 Then Get_BreathingEffectOffSet = 0
                            End If
                            If Item(GetPlayerMountSkin(Index)).Int(18) = 2 Then Get_BreathingEffectOffSet = IIf(breathingMove, 1, 0)
                        End If
                    End If
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Converts a body sheet row to the ring sheet row: 0 to 1, 1 to 2, 2 to 3, 3 to 0. Facing 1
    ''' gives body row 0, so the ring is read from y = 64.
    ''' </summary>
    Public Function GetCharacterFramePos(ByVal Dir As Byte) As Byte
        Select Case Dir
            Case 0
                GetCharacterFramePos = 1
            Case 1
                GetCharacterFramePos = 2
            Case 2
                GetCharacterFramePos = 3
            Case 3
                GetCharacterFramePos = 0
        End Select
    End Function

    ''' <summary>
    ''' Draws a player body (Target 1) or a map NPC (Target 2) from a source rectangle, applying
    ''' status tints. When Target is 1 and the player is mounted, the body is raised 12 pixels and
    ''' forced to column 0. On odd columns (x of 64 or 192) it also takes a 1-pixel breathing
    ''' offset.
    ''' </summary>
    Public Sub DrawSprite3(ByVal Target As Integer, ByVal Index As Integer, ByVal Sprite As Integer, ByVal Pos As Vector2, ByVal rec As Rectangle, ByVal sData As CharacterSprite.SpriteStateRec, Optional ByVal isHead As Boolean = False, Optional ByVal spriteTop As Byte = 0)
        Dim breathOffset As Integer
        Dim drawX As Integer = ConvertMapX(Pos.x)
        Dim drawY As Integer = ConvertMapY(Pos.y)
        Dim tint As Color

        Select Case Target
            Case 1
                If NotValid(Sprite, GraphicFiles(2).Max) Then Exit Sub
                Select Case Player(Index).IsAlive()
                    Case True
                        If Player(Index).Temp.Mount > 0 Then
                            drawY = drawY - 12
                            If rec.X / 64 = 1 Or rec.X / 64 = 3 Then breathOffset = 1
                            rec.X = 0
                        End If

                        ' While standing idle, the breathing offset follows breathingMove. It
                        ' overrides the mounted column offset set just above.
                        If Not Player(Index).Moving AndAlso Player(Index).Attacking = 0 AndAlso Player(Index).SpellBuffer.SpellAnimNum = 0 Then
                            If Player(Index).IsFishing = 0 Then
                                If Item(GetPlayerMountSkin(Index)).Int(18) = 2 Then
                                    breathOffset = IIf(breathingMove, 1, 0)
                                Else
                                    breathOffset = IIf(breathingMove, 1, 0)
                                End If
                            End If
                        End If

                        ' Tint precedence follows line order, with later lines winning: burned
                        ' beats freezing, which beats poisoned. Flash overrides all three. Hide
                        ' then keeps whichever colour won but sets alpha to 100.
                        tint = dfColor
                        If Player(Index).BuffsEffect.Poisoned Then tint = getColor.Green
                        If Player(Index).BuffsEffect.Freezing Then tint = ColorRGBA(135, 135, 255, 255)
                        If Player(Index).BuffsEffect.Burned Then tint = getColor.Red
                        If sData.Flash Then tint = ColorRGBA(255, 0, 0, 255)
                        If sData.Hide Then tint = ColorRGBA(tint.R, tint.G, tint.B, 100)

                        isHead = True
                        If isHead Then
                            ' The body is drawn in two horizontal bands. Only the upper 37 pixels
                            ' take the breathing offset, while the lower band starting 36 pixels
                            ' down stays fixed, so idle breathing moves the top half alone. Player
                            ' texture 13 is then laid over as a full 64x64 cell.
                            RenderTexture(Tex_Player(Sprite).body, drawX, drawY + breathOffset - 1, rec.X, rec.Y, rec.Width, 37, rec.Width, 37, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_Player(Sprite).body, drawX, drawY + 36, rec.X, rec.Y + 36, rec.Width, 36, rec.Width, 36, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_Player(13).body, drawX, drawY + breathOffset, rec.X, rec.Y, 64, 64, 64, 64, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        Else
                            RenderTexture(Tex_Player(Sprite).body, drawX, drawY + breathOffset, rec.X, rec.Y, rec.Width, 36, rec.Width, 36, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            RenderTexture(Tex_Player(Sprite).body, drawX, drawY + 36, rec.X, rec.Y + 36, rec.Width, 26, rec.Width, 26, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        End If
                    Case Else
                        RenderTexture(Tex_Player(Sprite).body, drawX, drawY, rec.X, rec.Y, rec.Width, rec.Height, rec.Width, rec.Height, dfColor, GameWindow, 0, False, False, 0, False, Flip.Normal)
                End Select

            Case 2
                If NotValid(Sprite, GraphicFiles(4).Max) Then Exit Sub
                With MapNpc(Index)
                    tint = dfColor
                    ' NPC tints also follow line order, from bleeding up to burned as the
                    ' strongest.
                    If .buffs.status.bleeding.active Then tint = ColorRGBA(200, 102, 42, 255)
                    If .buffs.status.poisoned.active Then tint = getColor.Green
                    If .buffs.status.freezing.active Then tint = ColorRGBA(135, 135, 255, 255)
                    If .buffs.status.burned.active Then tint = getColor.Red

                    If Npc(.Num).int(21) > 0 Then
                        ' Int(21) enlarges the NPC by that many percent. A value of 20 scales a
                        ' 64-pixel cell by 1.2, to 76.8 pixels.
                        RenderTexture(Tex_Npc(Sprite), drawX, drawY, rec.X, rec.Y, rec.Width * Convert.ToDouble(1 + Npc(.Num).int(21) * 0.01), rec.Height * Convert.ToDouble(1 + Npc(.Num).int(21) * 0.01), rec.Width, rec.Height, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                    Else
                        RenderTexture(Tex_Npc(Sprite), drawX, drawY, rec.X, rec.Y, rec.Width, rec.Height, rec.Width, rec.Height, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                        If Now.Month = 12 Then
                            Select Case Sprite
                                Case 2, 17, 94, 250
                                    RenderTexture(Tex_Misc(42), drawX, drawY, rec.X, rec.Y, rec.Width, rec.Height, rec.Width, rec.Height, tint, GameWindow, 0, False, False, 0, False, Flip.Normal)
                            End Select
                        End If
                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Steps the selected mage element forward and wraps from the last element back to 1. With
    ''' three elements, 3 becomes 1. It does nothing when only one element exists, and it flags the
    ''' choice for saving.
    ''' </summary>
    Public Sub SwitchElement()
        If PlayerClasses.Mage.ElementCount = 1 Then Exit Sub

        If Selected + 1 > PlayerClasses.Mage.ElementCount Then
            Selected = 1
        Else
            Selected = Selected + 1
        End If
        SaveSelected = True
    End Sub

    ''' <summary>
    ''' Ignores indices that fail NotValid against MAX_PLAYERS. Any other failure is reported, not
    ''' raised.
    ''' </summary>
    Public Sub SetPlayerHair(ByVal index As UShort, ByVal Hair As Integer)
        Try
            If NotValid(index, MAX_PLAYERS) Then Exit Sub
            Player(index).hair = Hair
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    Public Sub SetPlayerHairTint(ByVal index As UShort, ByVal HairTint As Color)
        Try
            If NotValid(index, MAX_PLAYERS) Then Exit Sub
            Player(index).HairTint = HairTint
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sixty-four hotkey entries, indices 0 to 63.
    ''' </summary>
    Public PlayerHotkeys(63) As StructPlayerHotkeys
    Public Structure StructPlayerHotkeys
        Dim KeyCode As Integer
        Dim Pressed As Boolean
    End Structure

    Public Structure ArrowRec
        Dim Num As Integer
        Dim Value As Integer
    End Structure

    Public Structure PickUpRec
        Dim Item As InvSlotRec
        Dim Pos As Vector2
        Dim Timer As Long
    End Structure

    Public Structure PlayerComboRec
        Dim Num As Integer
    End Structure

    ''' <summary>
    ''' Target holds the player index that DrawPlayer compares against to fill that player's
    ''' AutoTarget screen position.
    ''' </summary>
    Public Structure HunterRec
        Dim Arrow() As ArrowRec
        Dim Target As Integer
        Dim targetDir As Byte
        Dim targetType As Byte
    End Structure

    ''' <summary>
    ''' splSlot is set by SetPlayerSpell whenever a Polymorph spell is placed in a slot.
    ''' </summary>
    Public PlayerMole As PlayerMoleRec
    Public Structure PlayerMoleRec
        Dim hp As UShort
        Dim sprite As UShort
        Dim splSlot As Byte
    End Structure

    Public Structure PlayerElementRec
        Dim Num As UShort
        Dim Icon As UShort
        Dim Value As Byte
    End Structure

    Public Structure MageRec
        Dim ElementCount As Byte
    End Structure

    Public Structure PlayerClassesRec
        Dim Mage As MageRec
        Dim Hunter As HunterRec
    End Structure

    Public Structure InvSlotRec
        Dim Num As UShort
        Dim Value As UShort
    End Structure

    ''' <summary>
    ''' A non-zero Mount marks the player as mounted for drawing, walk speed and paperdoll
    ''' filtering. Invisible makes PlayerSearch ignore the player as a target.
    ''' </summary>
    Public Structure PlayerTempRec
        Dim Invisible As Boolean
        Dim PickUp As PickUpRec
        Dim MasterSprite As Integer
        Dim MasterTimer As Long
        Dim MasterPos As Vector2
        Dim Mount As UShort
        Dim store As modUI_PlayerStore.PlayerStoreRec
    End Structure

    Public PlayerExperience As Long

    Public PlayerStars As UShort
    Public PlayerStarsClaimed As Boolean
    Public PlayerStarsCount As Byte


    Public Structure TempPlayerStoreRec
        Dim Enable As Boolean
        Dim Title As String
    End Structure

    Public PlayerMagicShield As StructPlayerMagicShield
    Public Structure StructPlayerMagicShield
        Dim status As Boolean
        Dim Slot As Byte
    End Structure

    Public PlayerStoreData() As modUI_PlayerStore.PlayerStoreItemListRec

    ''' <summary>
    ''' Values 0 to 3. Only flotation gives GetPaperdollAnimationOffset a moving offset; every other
    ''' value yields (0, 0).
    ''' </summary>
    Public Enum PaperdollAnimation
        none
        breathing
        non_breathing
        flotation
    End Enum

    Public PlayerCoins As Integer

    ''' <summary>
    ''' Per-player state shared by the network handlers and the renderer. Its accessors keep a few
    ''' rules: GetName never returns Nothing, and SetDir, SetX and SetY restart the idle ring timer.
    ''' </summary>
    Public Structure PlayerRec
        Public name As String
        Public [class] As Byte
        Public sex As Byte
        Public access As Byte
        Public type As Byte
        Public level As UShort
        Public graphics As GraphicsRec
        Public sprite As CharSprite
        Public achievement As CharAchievement
        Public honor As UShort
        Public honorDate As Date
        Public masteryLevel As UShort
        Public vital() As Long
        Public stats As CharStats
        Public equipment As CharEquipment
        Public CashEquipment() As clsItem.InvItemRec
        Public Pin As Integer
        Public map As Integer
        Public Pos As Vector2
        Public dir As Byte
        Public status As StatusRec
        Public animation As PlayerAnimation
        Public timer As TimerRec
        Public movement As MovementRec
        Public MaxVital() As Long
        Public ScreenPos As Vector2
        Public Moving As Boolean
        Public Attacking As Byte
        Public MapGetTimer As Long
        Public hair As UShort
        Public HairTint As Color
        Public MagicShield As StructMagicShield
        Public SpellBuffer As PlayerSpellBufferRec
        Public ProjecTil() As ProjectilCacheRec
        Public CurCard As Long
        Public AmountOfCrafting As Long
        Public death As Boolean
        Public Language As Long
        Public AmountOfQuests As Integer
        Public DrillMod As DrillModRec
        Public Alpha As Long
        Public Temp As PlayerTempRec
        Public Reflection As ReflectionRec
        Public Interaction As Long
        Public pComboCount As Byte
        Public ElementSelect() As Integer
        Public Light As Integer
        Public AutoTarget As Vector2
        Public IsFishing As Integer
        Public DamageSkin As Byte
        Public ProjectilSkin As UShort
        Public BuffsEffect As PlayerBuffEffectRec
        Public Trap As PlayerTrapRec
        Public Emoticon As PlayerEmoticonRec
        Public Trapped As TrappedRec
        Public moleSprite As UShort
        ''' <summary>
        ''' Alive simply means the death flag is not set.
        ''' </summary>
        Public Function IsAlive() As Boolean
            IsAlive = Not Me.death
        End Function
        Public Function IsDeveloper() As Boolean
            IsDeveloper = access > AccessLevel.Player
        End Function
        Public Function IsMentor() As Boolean
            IsMentor = Me.type > PlayerType.Normal
        End Function

        ''' <summary>
        ''' Stores the five buff types this record tracks. Any other BuffType is ignored here;
        ''' SetPlayerBuff handles the local-only ones.
        ''' </summary>
        Public Sub SetBuff(ByVal buffId As BuffType, ByVal value As Boolean)

            Select Case buffId

                Case BuffType.POISON
                    Me.BuffsEffect.Poisoned = value
                Case BuffType.BURN
                    Me.BuffsEffect.Burned = value
                Case BuffType.FREEZE
                    Me.BuffsEffect.Freezing = value
                Case BuffType.speedDown
                    Me.BuffsEffect.speedDown = value
                Case BuffType.speedUp
                    Me.BuffsEffect.speedUp = value

            End Select

        End Sub
        ''' <summary>
        ''' Returns the Byte access level as a String, so callers convert it back, as GetPlayer does
        ''' with CByte.
        ''' </summary>
        Public Function GetAccess() As String
            Return Me.access
        End Function
        Public Sub SetAccess(ByVal value As Byte)
            Me.access = value
        End Sub
        Public Function [GetType]() As Byte
            Return Me.type
        End Function
        Public Sub SetType(ByVal value As Byte)
            Me.type = value
        End Sub
        Public Function GetName() As String
            ' Turns a Nothing or empty name into "", so IsPlaying and GetPlayerList can test
            ' emptiness without a null check.
            Return IIf(String.IsNullOrEmpty(name), "", name)
        End Function
        Public Sub SetName(ByVal value As String)
            Me.name = value
        End Sub
        Public Function GetSex() As Byte
            Return Me.sex
        End Function
        Public Sub SetSex(ByVal value As Byte)
            Me.sex = value
        End Sub
        Public Function GetMap() As UShort
            Return Me.map
        End Function
        Public Sub SetMap(ByVal value As UShort)
            Me.map = value
        End Sub
        Public Function GetDir() As Byte
            Return Me.dir
        End Function
        ''' <summary>
        ''' Changing direction counts as activity: it hides the ring for another 10 seconds.
        ''' </summary>
        Public Sub SetDir(ByVal value As Byte)
            equipment.idle.Start()
            Me.dir = value
        End Sub
        Public Function GetX() As Integer
            If IsNothing(Me.Pos) Then Return Nothing
            Return Me.Pos.x
        End Function
        ''' <summary>
        ''' The parameter is a Byte, so only coordinates 0 to 255 can be passed. Each move restarts
        ''' the idle timer, just as SetDir does.
        ''' </summary>
        Public Sub SetX(ByVal value As Byte)
            If IsNothing(Me.Pos) Then Return
            equipment.idle.Start()
            Me.Pos.x = value
        End Sub
        Public Function GetY() As Integer
            If IsNothing(Me.Pos) Then Return Nothing
            Return Me.Pos.y
        End Function
        Public Sub SetY(ByVal value As Byte)
            If IsNothing(Me.Pos) Then Return
            equipment.idle.Start()
            Me.Pos.y = value
        End Sub
        Public Function GetPosition() As Vector2
            Return New Vector2(GetX(), GetY())
        End Function
        ''' <summary>
        ''' Stores a new Vector2 built from the coordinates. Unlike SetX and SetY, it does not
        ''' restart the idle timer.
        ''' </summary>
        Public Sub SetPosition(ByVal value As Vector2)
            If IsNothing(value) Then Return
            Me.Pos = New Vector2(value.x, value.y)
        End Sub
        Public Function GetHonor() As UShort
            Return Me.honor
        End Function
        ''' <summary>
        ''' Walk speed depends on the FPS limit. Mounted or sped-up players get 4.9 above 30 FPS and
        ''' 4.7 otherwise. Everyone else gets 3.2 above 30 FPS and 3.6 at 30 or below.
        ''' </summary>
        Public Function GetWalkSpeed() As Double

            If Me.Temp.Mount > 0 Or Me.BuffsEffect.speedUp Then
                Select Case Options.GetFPSLimit()
                    Case Is > 30
                        Return 4.9
                    Case Else
                        Return 4.7
                End Select
            End If

            Select Case Options.GetFPSLimit()
                Case Is > 30
                    Return 3.2
                Case Else
                    Return 3.6
            End Select

        End Function
        Public Function GetStat(ByVal statIndex As Stats) As UShort
            Return Me.stats.all(statIndex)
        End Function
        Public Function GetStatPoints() As UShort
            Return Me.stats.points
        End Function
        Public Sub SetStatPoints(ByVal value As UShort)
            Me.stats.points = value
        End Sub
        Public Function GetAchievementPoints() As UShort
            Return Me.achievement.points
        End Function
        Public Function GetClass() As Byte
            Return Me.class
        End Function
        Public Sub SetClass(ByVal value As Byte)
            Me.class = value
        End Sub
        Public Function GetLevel() As UShort
            Return Me.level
        End Function
        Public Sub SetLevel(ByVal value As UShort)
            Me.level = value
        End Sub
        Public Function GetOffset() As Vector2
            Return Me.graphics.offset
        End Function
        Public Function GetBoxOffset() As Vector2
            Return Me.graphics.boxOffset
        End Function
        Public Function GetSprite() As UShort
            Return Me.sprite.normal
        End Function
        Public Sub SetSprite(ByVal value As UShort)
            Me.sprite.normal = value
        End Sub
        Public Function GetPolymorph() As UShort
            Return Me.sprite.polymorph
        End Function
        Public Sub SetPolymorph(ByVal value As UShort)
            Me.sprite.polymorph = value
        End Sub
        Public Function GetHair() As UShort
            Return Me.hair
        End Function
        Public Sub SetHair(ByVal value As UShort)
            Me.hair = value
        End Sub
        Public Function GetHairColor() As Color
            Return Me.HairTint
        End Function
        Public Sub SetHairColor(ByVal value As Color)
            Me.HairTint = value
        End Sub
        Public Function GetEquipmentId(ByVal equipmentIndex As Equipment) As UShort
            Return Me.equipment.normal(equipmentIndex).id
        End Function
        Public Function GetEquipment(ByVal equipmentIndex As Equipment) As clsItem.InventorySlot
            ' Packs id, value and a copied enhancement into a new slot, so the caller can change
            ' the result without touching the stored equipment.
            Return New clsItem.InventorySlot With {.id = GetEquipmentId(equipmentIndex), .value = Me.equipment.normal(equipmentIndex).value, .enhancement = GetEquipmentUpgrade(equipmentIndex)}
        End Function

        ''' <summary>
        ''' Copies the enhancement count. If upgrade data exists, it also copies entries 0 to 5 into
        ''' a newly allocated array; the stored upgrade array must therefore hold at least six
        ''' entries.
        ''' </summary>
        Private Function GetEquipmentUpgrade(ByVal equipmentIndex As Equipment) As clsItem.Enhancement

            GetEquipmentUpgrade = New clsItem.Enhancement
            GetEquipmentUpgrade.count = Me.equipment.normal(equipmentIndex).enhancement.count

            If IsNothing(Me.equipment.normal(equipmentIndex).enhancement.upgrade) Then Return GetEquipmentUpgrade
            ReDim GetEquipmentUpgrade.upgrade(5)
            For i As Integer = 0 To 5
                GetEquipmentUpgrade.upgrade(i) = Me.equipment.normal(equipmentIndex).enhancement.upgrade(i)
            Next
        End Function
        ''' <summary>
        ''' Returns the normal equipment id for a slot, replaced by the cash id when the matching
        ''' cash entry is non-zero. Slots not in the table keep cashType 0 and never look at cash
        ''' equipment.
        ''' </summary>
        Public Function GetPaperdollEquipment(ByVal equipmentIndex As Byte) As UShort

            Dim equipNum As UShort
            Dim cashType As UShort

            Try

                Select Case equipmentIndex
                    Case modEnumerations.Equipment.Cape
                        cashType = 1
                    Case modEnumerations.Equipment.Helmet
                        cashType = 2
                    Case modEnumerations.Equipment.Armor
                        cashType = 5
                    Case modEnumerations.Equipment.Legs
                        cashType = 8
                    Case modEnumerations.Equipment.Mask
                        cashType = 12
                    Case modEnumerations.Equipment.Shoes
                        cashType = 11
                    Case modEnumerations.Equipment.Weapon
                        cashType = 4
                    Case modEnumerations.Equipment.Shield
                        cashType = 6
                    Case modEnumerations.Equipment.Glove
                        cashType = 9
                    Case modEnumerations.Equipment.Shoulder
                        cashType = 3
                    Case modEnumerations.Equipment.Ring
                        cashType = 7
                    Case modEnumerations.Equipment.Mount
                        cashType = 10
                End Select

                equipNum = Me.equipment.normal(equipmentIndex).id

                If cashType > 0 Then
                    If Me.CashEquipment(cashType).num > 0 Then
                        equipNum = Me.CashEquipment(cashType).num
                    End If
                End If

            Catch ex As Exception
                GetExceptionInfo(ex, "")
            End Try

            Return equipNum
        End Function
        ''' <summary>
        ''' Builds 17 paperdoll entries. Index 0 stays at its default, and slots 1 to 16 each get
        ''' the chosen item id and the default colour. Slots without a cash mapping check
        ''' CashEquipment(0).
        ''' </summary>
        Public Function GetPaperdoll() As Paperdoll()

            Dim cashId As Byte
            Dim equipNum As UShort
            Dim equipNumCash As UShort

            Dim pd(16) As Paperdoll
            For i As Integer = 1 To 16

                Select Case i

                    Case modEnumerations.Equipment.Cape
                        cashId = 1
                    Case modEnumerations.Equipment.Helmet
                        cashId = 2
                    Case modEnumerations.Equipment.Armor
                        cashId = 5
                    Case modEnumerations.Equipment.Legs
                        cashId = 8
                    Case modEnumerations.Equipment.Mask
                        cashId = 12
                    Case modEnumerations.Equipment.Shoes
                        cashId = 11
                    Case modEnumerations.Equipment.Weapon
                        cashId = 4
                    Case modEnumerations.Equipment.Shield
                        cashId = 6
                    Case modEnumerations.Equipment.Glove
                        cashId = 9
                    Case modEnumerations.Equipment.Shoulder
                        cashId = 3
                    Case modEnumerations.Equipment.Ring
                        cashId = 7
                    Case modEnumerations.Equipment.Mount
                        cashId = 10
                    Case Else
                        cashId = 0
                End Select

                equipNum = 0
                equipNumCash = 0

                ' A non-zero cash entry means the normal slot is never read, so a normal item is
                ' hidden whenever a cash item occupies the same slot.
                If Me.CashEquipment(cashId).num > 0 Then
                    equipNumCash = Me.CashEquipment(cashId).num
                Else
                    equipNum = Me.equipment.normal(i).id
                End If

                pd(i).sprite = IIf(equipNumCash > 0, equipNumCash, equipNum)
                pd(i).color = dfColor

            Next

            Return pd
        End Function

        Public Structure GraphicsRec
            Dim offset As Vector2
            Dim boxOffset As Vector2
        End Structure

        Public Structure CharStats
            Dim points As UShort
            Dim all() As UShort
        End Structure

        Public Structure CharAchievement
            Dim points As UShort
        End Structure

        Public Structure CharEquipment
            Dim normal() As clsItem.InventorySlot
            Dim idle As IdleAnimation
            Structure IdleAnimation
                Dim sprite As UShort
                Dim frame As Byte
                Dim timer As Long
                ''' <summary>
                ''' Restarts idling: the frame goes back to 0 and the deadline is set to 10,000 ms
                ''' after now.
                ''' </summary>
                Sub Start()
                    Me.frame = 0
                    Me.timer = GetTickCount() + 10000
                End Sub
                ''' <summary>
                ''' Cycles through four frames, 0 to 3, then back to 0, but only while an idle
                ''' sprite is set. The four frames match the four flotation offsets.
                ''' </summary>
                Sub Tick()
                    If Me.sprite <= 0 Then Return
                    If Me.frame > 2 Then
                        Me.frame = 0
                    Else
                        Me.frame += 1
                    End If
                End Sub
                ''' <summary>
                ''' Flotation bobs through y offsets 0, -2, -4 and -2. A frame beyond the chosen
                ''' table, which is any frame above 0 for non-flotation values, returns the first
                ''' entry.
                ''' </summary>
                Public Function GetPaperdollAnimationOffset(ByVal paperdollAnimationId As PaperdollAnimation) As Vector2
                    Dim offsets(0) As Vector2
                    Try

                        Select Case paperdollAnimationId
                            Case PaperdollAnimation.flotation
                                ReDim offsets(3)
                                offsets(0) = New Vector2(0, 0)
                                offsets(1) = New Vector2(0, -2)
                                offsets(2) = New Vector2(0, -4)
                                offsets(3) = New Vector2(0, -2)
                            Case Else
                                ReDim offsets(0)
                                offsets(0) = New Vector2(0, 0)
                        End Select
                    Catch ex As Exception
                        GetExceptionInfo(ex, "")
                    End Try

                    If Me.frame > UBound(offsets) Then
                        Return offsets(0)
                    Else
                        Return offsets(Me.frame)
                    End If

                End Function

            End Structure

        End Structure

        Public Structure MovementRec
            Dim speed As Double
            Dim elapsed As Long
            Dim steps As Byte
        End Structure

        Public Structure PlayerAnimation
            Dim flash As Byte
        End Structure

        ''' <summary>
        ''' Each field is a GetTickCount deadline or start time in milliseconds. Zero means
        ''' inactive, as DrawPlayer uses for flashing and attacking.
        ''' </summary>
        Public Structure TimerRec
            Dim flashing As Long
            Dim walking As Long
            Dim attacking As Long
            Dim hide As Long
        End Structure

        Public Structure DrillModRec
            Dim DrillDepth As Byte
            Dim Dir As Byte
            Dim DirStar As SByte
            Dim Active As Boolean
            Dim Pause As Boolean
            Dim SoundIndex As Integer
        End Structure

        Public Structure CharSprite
            Dim normal As UShort
            Dim polymorph As UShort
            Dim hair As UShort
            Dim hairColor As Color
        End Structure

        Public Structure StatusRec
            Dim poisoningEffectNum As Integer
        End Structure

        Public Structure ReflectionRec
            Dim pos As Vector2
            Dim rec As Rectangle
            Dim Img As Integer
            Dim Type As Integer
        End Structure

        Public Structure StructMagicShield
            Dim HP As UShort
            Dim status As Boolean
        End Structure

        Public Structure PlayerBuffEffectRec
            Dim Poisoned As Boolean
            Dim Burned As Boolean
            Dim Freezing As Boolean
            Dim speedUp As Boolean
            Dim speedDown As Boolean
        End Structure

        Public Structure PlayerSpellBufferRec
            Dim SpellAnimNum As Integer
            Dim SpellAnim As Integer
            Dim SpellTimer As Long
            Dim SpellBoom As Boolean
        End Structure

        Public Structure ProjectilCacheRec
            Dim Num As UShort
            Dim TravelTime As Long
            Dim Timer As Long
            Dim Direction As Byte
            Dim Combo As Byte
            Dim X As Short
            Dim Y As Short
            Dim StateX As Short
            Dim StateY As Short
        End Structure

        Public Structure PlayerTrapRec
            Dim Spell As UShort
            Dim X As UShort
            Dim Y As UShort
            Dim Duration As Long
        End Structure

        Public Structure PlayerEmoticonRec
            Dim Num As Integer
            Dim Timer As Long
            Dim isPin As Boolean
        End Structure

        ''' <summary>
        ''' Duration is an absolute GetTickCount deadline, compared directly against the current
        ''' tick in DrawPlayer.
        ''' </summary>
        Public Structure TrappedRec
            Dim Sprite As UShort
            Dim Duration As Long
        End Structure

    End Structure

    Public MyPlayer As MyPlayerRec
    Structure MyPlayerRec
        Dim keys() As MyPlayerKeysRec
        Dim cooldown As MyPlayerCooldown
        Structure MyPlayerKeysRec
            Dim num As UShort
        End Structure
        Structure MyPlayerCooldown
            Dim inventory As CooldownInventory
            Structure CooldownInventory
                Dim consumable As Boolean
                Dim artifactSpellId As UShort
                Dim artifactTime As Long
            End Structure
        End Structure
        ''' <summary>
        ''' For artifacts, stores the linked spell from Data1 and sets the deadline to now plus the
        ''' spell cooldown in ms, plus 1000, plus Ping. A 5-second cooldown with 80 ms ping gives
        ''' now + 6080. The consumable flag is cleared for every item type.
        ''' </summary>
        Public Sub SetCooldown(ByVal itemId As UShort)

            Select Case Item(itemId).Type
                Case ItemType.Artifact
                    Me.cooldown.inventory.artifactSpellId = Item(itemId).Data1
                    Me.cooldown.inventory.artifactTime = GetTickCount() + Spell(Me.cooldown.inventory.artifactSpellId).CDTime * 1000 + 1000 + Ping
            End Select
            Me.cooldown.inventory.consumable = False
        End Sub

        ''' <summary>
        ''' Scans key slots 0 to 5 and skips empty ones (num 0). A key already held returns False.
        ''' With checkmax, a filled slot 5 also returns False, treating the six slots as full. keys
        ''' must have at least six entries.
        ''' </summary>
        Public Function canAddKey(ByVal _num As UShort, Optional ByVal checkmax As Boolean = False) As Boolean
            For i As Integer = 0 To 5
                If Me.keys(i).num > 0 Then
                    If Me.keys(i).num = _num Then
                        Return False
                    ElseIf checkmax And i = 5 Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' True exactly when the key number is already held in slots 0 to 5. checkmax stays False
        ''' here, so only the duplicate test decides.
        ''' </summary>
        Function canPassTile(ByVal _num As UShort) As Boolean
            Return Not canAddKey(_num)
        End Function

    End Structure

    ''' <summary>
    ''' Returns the Spanish name when Options.Lang is "ES", otherwise English. An unknown class
    ''' index returns 1, which becomes the text "1".
    ''' </summary>
    Public Function GetClassName(ByVal clsIndex As Byte) As String
        Select Case clsIndex
            Case 1
                Return IIf(Options.Lang = "ES", "Caballero", "Knight")
            Case 3
                Return IIf(Options.Lang = "ES", "Mago", "Mage")
            Case 2
                Return IIf(Options.Lang = "ES", "Acechador", "Stalker")
            Case 4
                Return IIf(Options.Lang = "ES", "Cazador", "Hunter")
            Case 5
                Return IIf(Options.Lang = "ES", "Nigromante", "Necromancer")
            Case 6
                Return IIf(Options.Lang = "ES", "Druida", "Druid")
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' For items, a sex requirement of 0 accepts anyone; otherwise the requirement minus 1 must
    ''' equal the player's sex, so an item value of 2 needs player sex 1. For non-items the values
    ''' must match exactly.
    ''' </summary>
    Public Function CompareSex(ByVal index As Integer, ByVal sex As Byte, Optional ByVal IsItem As Boolean = False) As Boolean

        Select Case IsItem
            Case True
                If sex > 0 Then
                    If Player(index).GetSex() <> sex - 1 Then
                        Return False
                    End If
                End If
            Case Else
                If Player(index).GetSex() <> sex Then
                    Return False
                End If
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Only 0 is Male; any positive value is treated as Female.
    ''' </summary>
    Public Function GetPlayerSexName(ByVal Sex As Byte) As String
        Dim Name As String = "Male"
        If Sex > 0 Then
            Name = "Female"
        End If
        GetPlayerSexName = Name
    End Function

    '#### Funtions for player ####
    Public Function IsPlaying(ByVal Index As Integer) As Boolean
        ' A slot counts as playing when its index passes NotValid against MAX_PLAYERS and its name
        ' is non-empty. No other field is checked.
        Dim playerAccountFilled As Boolean = False

        If NotValid(Index, MAX_PLAYERS) Then
            IsPlaying = False
            Exit Function
        End If

        If Not String.IsNullOrEmpty(Player(Index).GetName()) Then playerAccountFilled = True

        IsPlaying = playerAccountFilled
    End Function

    Public Function CompareClass(ByVal index As UShort, ByVal ClassIndex As Byte) As Boolean
        Return Player(index).GetClass() = ClassIndex
    End Function

    ''' <summary>
    ''' Collects indices 1 to Player_HighIndex that have a name. On any error it returns an empty
    ''' list, not Nothing.
    ''' </summary>
    Function GetPlayerList() As List(Of Integer)

        Try

            GetPlayerList = New List(Of Integer)
            For i As Integer = 1 To Player_HighIndex
                If Not String.IsNullOrEmpty(Player(i).GetName()) Then GetPlayerList.Add(i)
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, False)
            GetPlayerList = New List(Of Integer)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Returns the first playing index whose name equals Name exactly. An empty name, or no match,
    ''' returns 0, the function's default.
    ''' </summary>
    Public Function FindPlayer(ByVal Name As String) As Integer
        Dim I As Integer

        If String.IsNullOrEmpty(Name) Then
            FindPlayer = 0
            Exit Function
        End If

        Dim playerList As List(Of Integer) = GetPlayerList()
        For i2 As Integer = 1 To playerList.Count
            I = playerList(i2 - 1)

            If Player(I).GetName() = Name Then
                FindPlayer = I
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Packs slot contents as (item id, amount). Any slot that fails NotValid against 400 gives (0,
    ''' 0).
    ''' </summary>
    Public Function GetPlayerCashInvItem(ByVal invSlot As Integer) As Vector2
        If NotValid(invSlot, 400) Then Return New Vector2(0, 0)
        With PlayerCashInv(invSlot)
            Return New Vector2(CInt(.num), CInt(.value))
        End With
    End Function

    ''' <summary>
    ''' Clamps the stat to 1 through 255 before storing it: 0 or less becomes 1, and 300 becomes
    ''' 255.
    ''' </summary>
    Public Sub SetPlayerStat(ByVal Index As UShort, ByVal Stat As Stats, ByVal Value As Long)
        If Index <= 0 Or Index > MAX_PLAYERS Then Exit Sub

        If Value <= 0 Then Value = 1
        If Value > 255 Then Value = 255
        Player(Index).stats.all(Stat) = Value
    End Sub

    ''' <summary>
    ''' Slot 0 or anything above 400 returns Nothing.
    ''' </summary>
    Public Function GetCashInvItem(ByVal invSlot As UShort) As Vector2
        If invSlot = 0 Or invSlot > 400 Then Return Nothing
        Return New Vector2(PlayerCashInv(invSlot).num, PlayerCashInv(invSlot).value)
    End Function

    Public Sub SetPlayerCashInvItem(ByVal invSlot As UShort, ByVal itemId As UShort, ByVal itemValue As Integer)
        If NotValid(invSlot, 400) Then Exit Sub
        PlayerCashInv(invSlot).num = itemId
        PlayerCashInv(invSlot).value = itemValue
    End Sub

    Public Function GetInvItemNum(ByVal invSlot As Byte) As UShort
        If NotValid(invSlot, 49) Then Return Nothing
        Return PlayerInv(invSlot).id
    End Function

    Public Sub SetInvItemNum(ByVal invSlot As Byte, ByVal itmNum As Integer)
        Try
            If NotValid(invSlot, 49) Then Exit Sub
            PlayerInv(invSlot).id = itmNum
        Catch ex As Exception
            GetExceptionInfo(ex, "")
            Exit Sub
        End Try
    End Sub

    Public Function GetInvItemValue(ByVal invSlot As Byte) As Long
        If NotValid(invSlot, 49) Then Return Nothing
        Return PlayerInv(invSlot).value
    End Function

    ''' <summary>
    ''' When the crafting window is open, changing an amount recalculates its requirements right
    ''' away, so the window always reflects the new inventory.
    ''' </summary>
    Public Sub SetInvItemValue(ByVal invSlot As Byte, ByVal itmValue As Integer)
        Try
            If NotValid(invSlot, 49) Then Exit Sub
            PlayerInv(invSlot).value = itmValue
            If GUIWindow(UIEnum.CRAFT).Visible Then updateCraftingRequirements()
        Catch ex As Exception
            GetExceptionInfo(ex, "")
            Exit Sub
        End Try
    End Sub

    Public Sub SetPlayerCardLevel(ByVal Slot As UShort, ByVal Level As Byte)
        PlayerCards(Slot).Level = Level
    End Sub

    Public Sub SetPlayerMole(ByVal hp As UShort)
        PlayerMole.hp = hp
    End Sub

    Public Sub SetPlayerMoleSprite(ByVal sprite As UShort)
        PlayerMole.sprite = sprite
    End Sub


    ' \\ Player quest shit
    Structure PlayerQuestRec
        ''' <summary>
        ''' Status and progress of one quest. CurrentCount is a Long while TaskCount is a Byte.
        ''' </summary>
        Dim [Status] As Byte
        Dim [ActualTask] As Byte
        Dim [TaskCount] As Byte
        Dim [CurrentCount] As Long
        Dim QuestNum As Integer
    End Structure

    ' \\ Player Vitals
    Public Sub SetPlayerVital(ByVal Index As UShort, ByVal Vital As Vitals, ByVal Value As Long)
        ' Writes the value, then caps it at the current maximum, so a heal above max HP is stored
        ' as max HP. Values are not raised from below, so negative values stay as given.
        If Not IsPlaying(Index) Then Exit Sub

        ' Set vital
        Player(Index).vital(Vital) = Value

        ' Make sure they don't have more then they should
        If GetPlayerVital(Index, Vital) > GetPlayerMaxVital(Index, Vital) Then
            Player(Index).vital(Vital) = GetPlayerMaxVital(Index, Vital)
        End If
    End Sub

    ''' <summary>
    ''' Indices failing NotValid against MAX_PLAYERS return Nothing, which becomes 0 for this Long
    ''' result.
    ''' </summary>
    Public Function GetPlayerMaxVital(ByVal Index As UShort, ByVal Vital As Vitals) As Long
        If NotValid(Index, MAX_PLAYERS) Then Return Nothing
        Return Player(Index).MaxVital(Vital)
    End Function

    ''' <summary>
    ''' SetPlayerX and SetPlayerY write Pos directly and do not touch the idle timer, but the SetDir
    ''' call afterwards restarts it, so a teleport still hides the ring.
    ''' </summary>
    Public Sub SetPlayerPosition(ByVal Index As UShort, ByVal Pos As Vector2, ByVal Dir As Byte)
        SetPlayerX(Index, Pos.x)
        SetPlayerY(Index, Pos.y)
        Player(Index).SetDir(Dir)
    End Sub

    Public Sub SetPlayerX(ByVal Index As UShort, ByVal X As Integer)
        If Index <= 0 Or Index > MAX_PLAYERS Then Exit Sub
        Player(Index).Pos.x = X
        ' The minimap uses 5 pixels per tile: tile 12 becomes minimap x 60.
        MiniMapPlayer(Index).X = X * 5
    End Sub

    Public Sub SetPlayerY(ByVal Index As UShort, ByVal Y As Integer)
        If Index <= 0 Or Index > MAX_PLAYERS Then Exit Sub
        Player(Index).Pos.y = Y
        MiniMapPlayer(Index).Y = Y * 5
    End Sub

    Public Function GetPlayerVital(ByVal Index As Integer, ByVal Vital As Vitals) As Long

        ' An out-of-range index exits with the Long default of 0.
        If Index <= 0 Or Index > MAX_PLAYERS Then Exit Function

        Return Player(Index).vital(Vital)
    End Function

    ''' <summary>
    ''' Adds a base regeneration of a quarter of the level to each equipment bonus in Int(10 +
    ''' Vital), summed over slots 1 to 16. The Double is rounded into a Long, with halves going to
    ''' the even number, so level 10 gives 2 and level 11 gives 3. The values come from the local
    ''' player (MyIndex).
    ''' </summary>
    Public Function GetPlayerVitalRegen(ByVal Index As Integer, ByVal Vital As Vitals) As Long
        Dim equipNum As UShort
        Try

            If Index <= 0 Or Index > MAX_PLAYERS Then Return 0

            Select Case Vital
                Case Vitals.HP
                    GetPlayerVitalRegen = Player(MyIndex).GetLevel() * 0.25

                Case Vitals.MP
                    GetPlayerVitalRegen = Player(MyIndex).GetLevel() * 0.25
            End Select

            For i As Integer = 1 To 16
                equipNum = Player(MyIndex).GetEquipmentId(i)
                If Item(equipNum).Int(10 + Vital) > 0 Then
                    GetPlayerVitalRegen += Item(equipNum).Int(10 + Vital)
                End If
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, "")
        End Try

        Return GetPlayerVitalRegen

    End Function

    ''' <summary>
    ''' Sends a search or target request for a map point, a player or an NPC. It returns early
    ''' during drilling, while window 21 or chat is open, or in a shop or bank. A cursor search
    ''' needs the cursor inside the window bounds, while any other search needs a valid map tile.
    ''' </summary>
    Public Sub PlayerSearch(ByVal targetPos As Vector2, ByVal targetIndex As UShort, ByVal targetType As Byte, Optional ByVal isCursor As Boolean = False)
        Dim isFriendly As Boolean
        Try
            If drillDepth > 0 Then Exit Sub
            If GUIWindow(21).Visible Or OnChat Then Exit Sub
            If InShop Or InBank Then Exit Sub

            If isCursor Then
                If Not isInBounds(CurX, CurY) Then Exit Sub
            Else
                If Not IsValidMapPoint(targetPos.x, targetPos.y) Then Exit Sub
            End If

            Select Case targetType
                Case 1
                    If NotValid(targetIndex, MAX_PLAYERS) Then Exit Sub
                    ' Invisible players can never be searched.
                    If Player(targetIndex).Temp.Invisible Then Exit Sub
                Case 2
                    If NotValid(targetIndex, 50) Then Exit Sub
                    ' Friendly NPCs (behaviour 2) must be within 4 tiles, unless the NPC's
                    ' bool(18) is set; when too far, a log message is shown and nothing is sent.
                    If Npc(MapNpc(targetIndex).Num).behaviour = 2 Then isFriendly = True
                    If isFriendly Then
                        If Not IsInRange(4, GetPlayerX(MyIndex), GetPlayerY(MyIndex), targetPos.x, targetPos.y) And Not Npc(MapNpc(targetIndex).Num).bool(18) Then
                            CreateLogMsg(GetText(680, Nothing), getColor.Red)
                            Exit Sub
                        End If
                    Else
                        ' For hostile NPCs, clicking the current target clears it and sends a
                        ' search with index 0 and type 0. Clicking any other NPC makes it the new
                        ' target.
                        If MyTargetType = targetType And targetIndex = MyTarget Then
                            MyTarget = 0
                            MyTargetType = 0
                            targetIndex = 0
                            targetType = 0
                        Else
                            MyTarget = targetIndex
                            MyTargetType = targetType
                        End If
                    End If
            End Select

            Send_Search(targetType, targetIndex, targetPos)
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Stops any walk in progress by clearing the moving flag and the pixel offset, so the player
    ''' snaps onto its tile.
    ''' </summary>
    Public Sub ClearPlayerMove(ByVal playerIndex As UShort)
        With Player(playerIndex)
            .Moving = False
            .graphics.offset = New Vector2(0, 0)
        End With
    End Sub

    ' \\ Player Spells
    Public Structure PlayerSpellRec
        Dim Spell As UShort
        Dim Uses As Integer
        Dim Master As Boolean
    End Structure

    ''' <summary>
    ''' Stores the spell in the slot. A Polymorph spell also records its slot in PlayerMole, so the
    ''' last polymorph spell set is the one remembered.
    ''' </summary>
    Public Sub SetPlayerSpell(ByVal splSlot As Byte, ByVal splNum As UShort, ByVal splUses As Integer, ByVal splMaster As Boolean)
        With PlayerSpells(splSlot)
            .Spell = splNum
            .Uses = splUses
            .Master = splMaster
            If Spell(.Spell).Type = SpellType.Polymorph Then PlayerMole.splSlot = splSlot
        End With
    End Sub

    Public PlayerBank As BankRec
    Public Structure BankRec
        Dim slot As UShort
        Dim Item() As clsItem.InvItemRec
    End Structure

    ''' <summary>
    ''' Confuse, blind, mute and tired are stored only on CPlayer, and only when the player is the
    ''' local one; for other players they are dropped. Every other buff goes to PlayerRec.SetBuff,
    ''' which keeps only its five types.
    ''' </summary>
    Public Sub SetPlayerBuff(ByVal playerIndex As UShort, ByVal buffId As BuffType, ByVal value As Boolean)
        Select Case buffId
            Case BuffType.confuse : If playerIndex = MyIndex Then CPlayer.buffs.confused = value
            Case BuffType.blind : If playerIndex = MyIndex Then CPlayer.buffs.blindness = value
            Case BuffType.mute : If playerIndex = MyIndex Then CPlayer.buffs.muted = value
            Case BuffType.tired : If playerIndex = MyIndex Then CPlayer.buffs.tired = value
            Case Else : Player(playerIndex).SetBuff(buffId, value)
        End Select
    End Sub

End Module
