' Computes combat and equipment figures for a player: damage based on strength, on intelligence,
' and on strength plus agility, defense for a candidate item, and the label and slot of an item
' type. Most damage functions follow one pattern. They read the equipped weapon from Player, take
' a base Data2 from a candidate item or else from that weapon, and add a weighted stat from
' GetPlayerStat. They then quarter the sum when the weapon's MType does not suit the formula and
' apply buff adjustments. GetItemDamage, GetPlayerRange and GetPlayerItemDef also scale by 0.8
' and, for the local player at MyIndex, add the Vital of matching spells in PlayerBuffs.
' GetItemEquipment supplies the slot used by GetPlayerItemDef, and GetPlayerEquip feeds
' GetArmorBonus.
Option Explicit On

Partial Module modGameLogic
    ' *****************
    ' ** Comprobando ***
    ' *****************

    Public Function GetItemDamage(Index As Integer, itemId As UShort) As Long
        ' Estimates damage for itemId as if player Index used it, branching on the item's MType
        ' (0, 1, 2 or 3). Any other MType leaves 0 before the final scaling and buff step. Returns
        ' 0 at once when the player is not in game.
        GetItemDamage = 0
        If modPlayer.IsPlaying(Index) = False Then Exit Function
        Dim MagicDamage As Long, projectileId As Long, i As Long, WeaponSlot As Long, strength As Long, lvl As Long, WeaponType As Byte, X As Long
        WeaponSlot = Player(Index).GetEquipmentId(Equipment.Weapon)
        ' lvl is the level divided by 2.5 and rounded by CLng to the nearest whole number, with
        ' ties going to even. Level 4 gives 1.6 → 2 and level 1 gives 0.4 → 0, which the check
        ' below lifts to 1 so the Data2 * lvl terms in types 1–3 never vanish.
        lvl = CLng(Player(Index).GetLevel() / 2.5)

        Dim SelectedType As Long = Item(itemId).MType
        WeaponType = CByte(Item(WeaponSlot).MType)

        If lvl = 0 Then
            lvl = 1
        End If

        Select Case SelectedType
            Case 0
                ' MType 0 is strength based. The stat is read with the weapon slot passed to
                ' GetPlayerStat, the candidate's own strength bonus is added, and Data2 is not
                ' scaled by level. Example: Data2 20 and strength 10 give 20 + 15 = 35.
                strength = GetPlayerStat(Index, Stats.strength, Equipment.Weapon, False)
                strength += Item(itemId).Add_Stat(Stats.strength)
                GetItemDamage = CLng(Item(itemId).Data2 + (strength * 1.5))

                ' When a weapon is equipped and its MType is not 0, the result drops to a quarter,
                ' e.g. 35 → CLng(8.75) = 9.
                If WeaponSlot > 0 And WeaponType <> 0 Then
                    GetItemDamage = CLng(GetItemDamage * 0.25)
                End If
            Case 1
                ' Intelligence is read for slot 0. The equipped weapon's intelligence bonus is
                ' then taken off and the candidate's added, so the stat reflects the candidate in
                ' place of the current weapon.
                MagicDamage = GetPlayerStat(Index, Stats.intelligence, 0, False)
                MagicDamage -= Item(WeaponSlot).Add_Stat(Stats.intelligence)
                MagicDamage += Item(itemId).Add_Stat(Stats.intelligence)

                ' Example: Data2 10, lvl 2 and intelligence 30 give 20 + 20 = 40, then 0.95 → 38.
                GetItemDamage = CLng(Item(itemId).Data2 * lvl + (MagicDamage / 1.5))

                If SelectedType = 1 Then
                    GetItemDamage = CLng(GetItemDamage * 0.95)
                Else
                    GetItemDamage = CLng(GetItemDamage * 0.25)
                End If
            Case 3
                ' MType 3 mirrors MType 1 with strength in place of intelligence, including the
                ' weapon-bonus swap and the level-scaled Data2.
                strength = GetPlayerStat(Index, Stats.strength, 0, False)
                strength -= Item(WeaponSlot).Add_Stat(Stats.strength)
                strength += Item(itemId).Add_Stat(Stats.strength)

                GetItemDamage = CLng(Item(itemId).Data2 * lvl + (strength / 1.5))

                If SelectedType = 3 Then
                    GetItemDamage = CLng(GetItemDamage * 0.95)
                Else
                    GetItemDamage = CLng(GetItemDamage * 0.25)
                End If
            Case 2
                ' MType 2 takes the arrow selected in PlayerClasses.Hunter.Arrow, falling back to
                ' item 1 when none is set. The arrow item's Data1 indexes Projectil, whose Damage
                ' is added on top. Without a projectile the result is fixed at 1 before scaling.
                X = PlayerClasses.Hunter.Arrow(Selected).Num
                If X = 0 Then X = 1
                projectileId = Item(X).Data1
                If projectileId > 0 Then
                    strength = GetPlayerStat(Index, Stats.strength, 0, False)
                    strength -= Item(WeaponSlot).Add_Stat(Stats.strength)
                    strength += Item(itemId).Add_Stat(Stats.strength)

                    GetItemDamage = CLng(Item(itemId).Data2 * lvl + (strength / 1.5) + Projectil(projectileId).Damage)
                Else
                    GetItemDamage = 1
                End If

                If SelectedType = 2 Then
                    GetItemDamage = CLng(GetItemDamage * 0.95)
                Else
                    GetItemDamage = CLng(GetItemDamage * 0.25)
                End If
        End Select

        ' Every branch is cut to 80% here, e.g. 9 → CLng(7.2) = 7. A result of 1 from the
        ' no-projectile path stays CLng(0.8) = 1.
        GetItemDamage = CLng(GetItemDamage * 0.8)

        ' Only when Index is MyIndex are the ten PlayerBuffs slots scanned. Each slot holding an
        ' inmovility-type buff or the TormentaInfinita spell adds that spell's Vital, after the
        ' 80% cut, so the bonus is not scaled.
        If Index = MyIndex Then
            For i = 1 To 10
                Dim spellId As Long = PlayerBuffs(i).spellId
                If (spellId > 0 And Spell(spellId).BuffType = BuffType.inmovility) Or spellId = SpellDefine.TormentaInfinita Then
                    GetItemDamage = GetItemDamage + Spell(spellId).Vital
                End If
            Next
        End If
    End Function

    Public Function GetPlayerBasicDamage(playerIndex As UShort) As Integer
        Try
            ' Class 1 gets its GetPlayerDamage plus level / 2.5 * 5, i.e. twice the level (level
            ' 10 adds 20). Class 4 gets GetPlayerDamage alone, and every other class gets 0. The
            ' Long result is narrowed by CInt; an overflow there lands in the Catch, which leaves
            ' the default 0.
            Select Case Player(playerIndex).GetClass()
                Case 1
                    Return CInt(GetPlayerDamage(playerIndex, 0, 0) + Math.Abs(Player(playerIndex).GetLevel() / 2.5 * 5))
                Case 4
                    Return CInt(GetPlayerDamage(playerIndex, 0, 0))
                Case Else
                    Return 0
            End Select
        Catch e As Exception
            GetExceptionInfo(e, False, False)
        End Try
    End Function

    ''' <summary>
    ''' Strength-based damage for the equipped weapon, or for itemId when one is given. spellBonus
    ''' only enters the no-item path. An index outside 1..MAX_PLAYERS or any exception returns 0.
    ''' </summary>
    Public Function GetPlayerDamage(playerIndex As Integer, Optional itemId As UShort = 0, Optional spellBonus As Integer = 0) As Long
        Dim strength As Integer, lvl As Integer, Weapon As Integer, weaponType As Byte, Damage As Integer

        Try
            If playerIndex <= 0 Or playerIndex > MAX_PLAYERS Then
                GetPlayerDamage = 0
                Exit Function
            End If

            Weapon = Player(playerIndex).GetEquipmentId(Equipment.Weapon)
            lvl = CInt(Player(playerIndex).GetLevel() / 2.5)
            strength = GetPlayerStat(playerIndex, Stats.strength, 0, False)

            ' A candidate item takes precedence over the equipped weapon as the source of base
            ' Damage and weapon type. With neither, both stay 0.
            If itemId > 0 Then
                Damage = Item(itemId).Data2
                weaponType = CByte(Item(itemId).MType)
            ElseIf Weapon > 0 Then
                Damage = Item(Weapon).Data2
                weaponType = CByte(Item(Weapon).MType)
            End If

            Select Case itemId
                Case 0
                    ' With no item and no weapon nothing is added here, so the result is only the
                    ' buff adjustment below. Class 1 scales strength by 1.25 and other classes by
                    ' 1.4, e.g. Damage 30, strength 20, class 1 → 30 + 25 = 55.
                    If Weapon > 0 Then
                        Select Case Player(playerIndex).GetClass
                            Case 1
                                GetPlayerDamage = CLng(GetPlayerDamage + (Damage + strength * 1.25 + spellBonus))
                            Case Else
                                GetPlayerDamage = CLng(GetPlayerDamage + (Damage + strength * 1.4 + spellBonus))
                        End Select

                        If weaponType <> 0 Then
                            GetPlayerDamage = CLng(GetPlayerDamage * 0.25)
                        End If
                    End If
                Case Else
                    If Weapon <= 0 And itemId = 0 Then
                        GetPlayerDamage = 1
                    Else
                        ' For a candidate item strength counts double and spellBonus is ignored. A
                        ' non-zero weapon type quarters the sum.
                        GetPlayerDamage = GetPlayerDamage + (Damage + strength * 2)

                        If weaponType <> 0 Then
                            GetPlayerDamage = CLng(GetPlayerDamage * 0.25)
                        End If
                    End If
            End Select

            ' Damage buffs are added and reduceDamage buffs subtracted, both through GetBuffBonus,
            ' after the weapon-type penalty, so they are never quartered.
            GetPlayerDamage = GetPlayerDamage + GetBuffBonus(playerIndex, BuffType.damage)
            GetPlayerDamage = GetPlayerDamage - GetBuffBonus(playerIndex, BuffType.reduceDamage)

            Exit Function
        Catch e As Exception
            GetExceptionInfo(e, "", False)

        End Try

        GetPlayerDamage = 0
    End Function

    ''' <summary>
    ''' Intelligence-based counterpart of GetPlayerDamage; here weapon type 1 is the unpenalized
    ''' type and any other type is quartered. playerIndex is unsigned, so only 0 and values above
    ''' MAX_PLAYERS are rejected, returning 0.
    ''' </summary>
    Public Function GetPlayerMagic(playerIndex As UShort, Optional itemId As UShort = 0) As Long
        Dim Weapon As Long, Magic As Long, weaponType As Byte

        Try
            If playerIndex = 0 Or playerIndex > MAX_PLAYERS Then Exit Function

            Weapon = Player(playerIndex).GetEquipmentId(Equipment.Weapon)

            If itemId > 0 Then
                Magic = Item(itemId).Data2
                weaponType = CByte(Item(itemId).MType)
            ElseIf Weapon > 0 Then
                Magic = Item(Weapon).Data2
                weaponType = CByte(Item(Weapon).MType)
            End If

            Select Case itemId
                Case 0
                    If Weapon > 0 Then
                        ' Example: Magic 20, intelligence 30 and weapon type 1 give 20 + 42 = 62.
                        ' With weapon type 0 the result is CLng(15.5) = 16.
                        GetPlayerMagic = CLng(Magic + GetPlayerStat(playerIndex, Stats.intelligence, 0, False) * 1.4)

                        If weaponType <> 1 Then GetPlayerMagic = CLng(GetPlayerMagic * 0.25)
                    End If
                Case Else
                    ' When a candidate item is given but no weapon is equipped, the result is 1
                    ' and the item is ignored. Otherwise intelligence is weighted 1.5.
                    If Weapon <= 0 Then
                        GetPlayerMagic = 1
                    Else
                        GetPlayerMagic = CLng(Magic + GetPlayerStat(playerIndex, Stats.intelligence, 0, False) * 1.5)
                        If weaponType <> 1 Then GetPlayerMagic = CLng(GetPlayerMagic * 0.25)
                    End If
            End Select

            ' Magic damage buffs add and reduceMagicDamage buffs subtract, as in GetPlayerDamage.
            GetPlayerMagic = GetPlayerMagic + GetBuffBonus(playerIndex, BuffType.magicDamage)
            GetPlayerMagic = GetPlayerMagic - GetBuffBonus(playerIndex, BuffType.reduceMagicDamage)
            Exit Function
        Catch e As Exception
            GetExceptionInfo(e, "", False)
        End Try

        GetPlayerMagic = 0
    End Function

    ''' <summary>
    ''' Ranged figure from strength and agility. Only players that CompareClass matches to class 4
    ''' get a value; all others get 0, as do indexes outside 1..MAX_PLAYERS.
    ''' </summary>
    Public Function GetPlayerRange(playerIndex As UShort, Optional itemId As UShort = 0, Optional spellBonus As Long = 0) As Long
        Dim Weapon As Long, strength As Long, lvl As Long, agility As Long, projectilData As Integer, weaponType As Byte, Data As Long, Arrow As Integer

        GetPlayerRange = 0

        If playerIndex <= 0 Or playerIndex > MAX_PLAYERS Then Exit Function
        If CompareClass(playerIndex, 4) = False Then
            GetPlayerRange = 0
            Exit Function
        End If

        Weapon = Player(playerIndex).GetEquipmentId(Equipment.Weapon)
        lvl = CLng(Player(playerIndex).GetLevel() / 2.5)
        strength = GetPlayerStat(playerIndex, Stats.strength, 0, False)
        agility = GetPlayerStat(playerIndex, Stats.agility, 0, False)

        If itemId > 0 Then
            Data = Item(itemId).Data2
            weaponType = CByte(Item(itemId).MType)
        ElseIf Weapon > 0 Then
            Data = Item(Weapon).Data2
            weaponType = CByte(Item(Weapon).MType)
        End If

        Select Case itemId
            Case 0
                If Weapon > 0 Then
                    ' With no candidate item, the selected arrow's ProjecTil field picks a
                    ' Projectil whose Damage is folded into spellBonus. spellBonus is passed
                    ' ByVal, so the caller's value is unchanged. This path applies no weapon-type
                    ' penalty, and without a projectile the result is 1.
                    Arrow = PlayerClasses.Hunter.Arrow(Selected).Num
                    projectilData = Item(Arrow).ProjecTil

                    If projectilData > 0 Then
                        spellBonus += Projectil(projectilData).Damage
                        ' Example: Data 40, strength 10, agility 20 and projectile damage 15 give
                        ' 40 + 9 + 12 + 15 = 76, then the 0.8 below → CLng(60.8) = 61.
                        GetPlayerRange = CLng(GetPlayerRange + (Data + (strength * 0.9 + agility * 0.6) + spellBonus))
                    Else
                        GetPlayerRange = 1
                    End If
                End If
            Case Else
                ' A candidate item is evaluated without any projectile damage. With no weapon
                ' equipped the result is 1 regardless of the item.
                If Weapon = 0 Then
                    GetPlayerRange = 1
                Else
                    GetPlayerRange = CLng(GetPlayerRange + (Data + (strength * 0.9 + agility * 0.6) + spellBonus))
                    If weaponType <> 0 Then
                        GetPlayerRange = CLng(GetPlayerRange * 0.25)
                    End If
                End If
        End Select

        GetPlayerRange = CLng(GetPlayerRange * 0.8)

        ' Same local-player buff scan as in GetItemDamage, added after the 80% cut.
        If playerIndex = MyIndex Then
            Dim i As Integer = 1

            For i = 1 To 10
                Dim spellId As Integer = PlayerBuffs(i).spellId

                If (spellId > 0 And Spell(spellId).BuffType = BuffType.inmovility) Or spellId = SpellDefine.TormentaInfinita Then
                    GetPlayerRange = GetPlayerRange + Spell(spellId).Vital
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Returns (level × 10 + strength) × 4, e.g. level 5 and strength 20 give 280. No return type
    ''' is declared, so the value comes back as Object.
    ''' </summary>
    Public Function GetSolar(Index As Integer)
        GetSolar = 0
        GetSolar = (((Player(Index).GetLevel() * 10) + GetPlayerStat(Index, Stats.strength, 0, False))) * 4
    End Function

    ''' <summary>
    ''' Display label for an item's type: Spanish when Options.Lang is "ES", English otherwise. IIf
    ''' returns Object, hence the CStr around each choice.
    ''' </summary>
    Public Function GetItemEquipmentName(itemId As UShort) As String

        Select Case Item(itemId).Type
            Case TypeOfItem.Helmet
                Return CStr(IIf(Options.Lang = "ES", "Casco", "Helmet"))
            Case TypeOfItem.Weapon
                Return CStr(IIf(Options.Lang = "ES", "Arma", "Weapon"))
            Case TypeOfItem.Earring
                Return CStr(IIf(Options.Lang = "ES", "Pendientes", "Earrings"))
            Case TypeOfItem.MagicBook
                Return CStr(IIf(Options.Lang = "ES", "Libro Mágico", "Magic Book"))
            Case TypeOfItem.Armor
                Return CStr(IIf(Options.Lang = "ES", "Armadura", "Armor"))
            Case TypeOfItem.Glove
                Return CStr(IIf(Options.Lang = "ES", "Guantes", "Gloves"))
            Case TypeOfItem.Shoes
                Return CStr(IIf(Options.Lang = "ES", "Zapatos", "Shoes"))
            Case TypeOfItem.Shield
                Return CStr(IIf(Options.Lang = "ES", "Escudo", "Shield"))
            Case TypeOfItem.Cape
                Return CStr(IIf(Options.Lang = "ES", "Capa", "Cape"))
            Case TypeOfItem.Mask
                Return CStr(IIf(Options.Lang = "ES", "Accesorio", "Accessory"))
            Case TypeOfItem.Belt
                Return CStr(IIf(Options.Lang = "ES", "Cinturón", "Belt"))
            Case TypeOfItem.Legs
                Return CStr(IIf(Options.Lang = "ES", "Pantalon", "Pants"))
            Case TypeOfItem.Mount
                ' Mounts with Rarity other than 2 take text entry 668 from GetText. Rarity 2 is
                ' labelled as a mount skin.
                If Item(itemId).Rarity <> 2 Then
                    Return GetText(668, Nothing)
                End If

                Return CStr(IIf(Options.Lang = "ES", "Diseño de Montura", "Mount Skin"))
            Case TypeOfItem.Ring
                Return CStr(IIf(Options.Lang = "ES", "Anillo", "Ring"))
            Case TypeOfItem.Necklace
                Return CStr(IIf(Options.Lang = "ES", "Collar", "Necklace"))
            Case TypeOfItem.Shoulder
                Return CStr(IIf(Options.Lang = "ES", "Hombrera", "Shoulder"))
            Case TypeOfItem.Arrow
                Return CStr(IIf(Options.Lang = "ES", "Proyectil", "Arrow"))
            Case TypeOfItem.Bait
                Return CStr(IIf(Options.Lang = "ES", "Cebo", "Bait"))
            Case TypeOfItem.Potion
                Return CStr(IIf(Options.Lang = "ES", "Pócima", "Potion"))
            Case TypeOfItem.Master
                Return CStr(IIf(Options.Lang = "ES", "Maestro", "Master"))
            Case TypeOfItem.ArrowPack
                Return CStr(IIf(Options.Lang = "ES", "Paquete Flechas", "Arrow Pack"))
            Case TypeOfItem.Buff
                Return "Buff"
            Case TypeOfItem.Premium
                ' Premium items are labelled by their Special integer. Unlisted values fall back
                ' to "Premium".
                Select Case Item(itemId).Int(MyItemInt.Special)
                    Case 0
                        Return CStr(IIf(Options.Lang = "ES", "Hairtint Ticket", "Hairtint Ticket"))
                    Case 1
                        Return CStr(IIf(Options.Lang = "ES", "Tienda", "Store"))
                    Case 4
                        Return CStr(IIf(Options.Lang = "ES", "Transformación", "Polymorphism"))
                    Case 6
                        Return CStr(IIf(Options.Lang = "ES", "Fuente", "Font Skin"))
                    Case 9
                        Return CStr(IIf(Options.Lang = "ES", "Potenciador", "Boost"))
                    Case 10
                        Return CStr(IIf(Options.Lang = "ES", "Proyectil", "Projectile"))
                    Case 11
                        Return CStr(IIf(Options.Lang = "ES", "Paquete de Emoji", "Emoji Pack"))
                    Case 12
                        Return CStr(IIf(Options.Lang = "ES", "Expansión", "Expansion"))
                End Select
                Return "Premium"
            Case TypeOfItem.Etc
                ' Etc items with amount 1 get the investigation label; others stay "Etc".
                If Item(itemId).amount = 1 Then
                    Return CStr(IIf(Options.Lang = "ES", "Investigación", "Investigation"))
                End If

                Return "Etc"
            Case TypeOfItem.Manual
                Return CStr(IIf(Options.Lang = "ES", "Manual", "Manual"))
            Case TypeOfItem.Insect
                Return CStr(IIf(Options.Lang = "ES", "Insecto", "Insect"))
            Case TypeOfItem.Recipe
                Return CStr(IIf(Options.Lang = "ES", "Receta", "Recipe"))
            Case TypeOfItem.Teleport
                Return CStr(IIf(Options.Lang = "ES", "Teletransporte", "Teleport"))
            Case TypeOfItem.Enhancement
                Return CStr(IIf(Options.Lang = "ES", "Enhancement", "Enhancement"))
            Case TypeOfItem.Spell
                Return CStr(IIf(Options.Lang = "ES", "Habilidad", "Spell"))
            Case TypeOfItem.GiftBox
                Return CStr(IIf(Options.Lang = "ES", "Caja de Regalo", "Gift Box"))
            Case TypeOfItem.Artifact
                Return CStr(IIf(Options.Lang = "ES", "Artefacto", "Artifact"))
        End Select
        ' Types not matched above fall through to here: item id 1030 is labelled "Pin" and
        ' everything else "Etc".
        If itemId = 1030 Then
            Return "Pin"
        End If
        Return "Etc"
    End Function

    ''' <summary>
    ''' Maps an item type to the equipment slot it occupies; MagicBook goes to the Stringuer slot.
    ''' Types without a case return the Equipment enum's zero value, which GetPlayerItemDef then
    ''' passes on to GetPlayerStat.
    ''' </summary>
    Public Function GetItemEquipment(itemId As UShort) As Equipment

        Select Case Item(itemId).Type
            Case TypeOfItem.Helmet
                Return Equipment.Helmet
            Case TypeOfItem.Weapon
                Return Equipment.Weapon
            Case TypeOfItem.Earring
                Return Equipment.Earring
            Case TypeOfItem.MagicBook
                Return Equipment.Stringuer
            Case TypeOfItem.Armor
                Return Equipment.Armor
            Case TypeOfItem.Glove
                Return Equipment.Glove
            Case TypeOfItem.Shoes
                Return Equipment.Shoes
            Case TypeOfItem.Shield
                Return Equipment.Shield
            Case TypeOfItem.Cape
                Return Equipment.Cape
            Case TypeOfItem.Mask
                Return Equipment.Mask
            Case TypeOfItem.Belt
                Return Equipment.Belt
            Case TypeOfItem.Legs
                Return Equipment.Legs
            Case TypeOfItem.Mount
                Return Equipment.Mount
            Case TypeOfItem.Ring
                Return Equipment.Ring
            Case TypeOfItem.Necklace
                Return Equipment.Necklace
            Case TypeOfItem.Shoulder
                Return Equipment.Shoulder
        End Select

    End Function

    ''' <summary>
    ''' Defense estimate for wearing itemId. Only ids 1..2000 for an in-game player are evaluated;
    ''' anything else returns 0.
    ''' </summary>
    Public Function GetPlayerItemDef(Index As Integer, itemId As UShort) As Long

        Dim pRes As Long, resBase As Integer, helmet As Integer, armor As Integer, gloves As Integer, boots As Integer, i As Integer, shield As Integer, spellId As Integer

        GetPlayerItemDef = 0
        If itemId <= 0 Or itemId > 2000 Then Exit Function
        If modPlayer.IsPlaying(Index) = False Then Exit Function
        Dim selectedType As Integer = Item(itemId).Type
        ' The current armor pieces are read first so the candidate can replace just its own slot
        ' below. Legs and Cape change nothing.
        helmet = Player(Index).GetEquipmentId(Equipment.Helmet)
        armor = Player(Index).GetEquipmentId(Equipment.Armor)
        gloves = Player(Index).GetEquipmentId(Equipment.Glove)
        boots = Player(Index).GetEquipmentId(Equipment.Shoes)
        shield = Player(Index).GetEquipmentId(Equipment.Shield)

        ' Endurance is read with the candidate's equipment slot, from GetItemEquipment, passed to
        ' GetPlayerStat.
        pRes = GetPlayerStat(Index, Stats.endurance, GetItemEquipment(itemId), False)


        Select Case Item(itemId).Type
            Case TypeOfItem.Helmet
                helmet = itemId
            Case TypeOfItem.Armor
                armor = itemId
            Case TypeOfItem.Glove
                gloves = itemId
            Case TypeOfItem.Shoes
                boots = itemId
            Case TypeOfItem.Shield
                shield = itemId
            Case TypeOfItem.Legs
            Case TypeOfItem.Cape
        End Select

        ' A set bonus applies only when helmet, armor, gloves and boots are all filled, counting
        ' the candidate. It is 30% of armor plus helmet endurance, ×1.5 with a shield, and at
        ' least 1. Example: 20 + 10 → 9; with a shield 13.5 → CInt 14 (ties to even).
        If helmet > 0 And armor > 0 And gloves > 0 And boots > 0 Then
            resBase = CInt((Item(armor).Add_Stat(Stats.endurance) + Item(helmet).Add_Stat(Stats.endurance)) * 0.3)

            If shield > 0 Then resBase = CInt(resBase * 1.5)
            If resBase <= 0 Then resBase = 1
        End If

        ' Example: pRes 50 and item endurance 10 give 36. With resBase 14 the result is (36 + 14)
        ' × 0.8 = 40.
        GetPlayerItemDef = CLng(((pRes + Item(itemId).Add_Stat(Stats.endurance)) * 0.6 + resBase) * 0.8)

        ' For the local player, fifteen buff slots are scanned, and each defense-type buff adds
        ' its Vital after the 0.8 scaling.
        If Index = MyIndex Then
            For i = 1 To 15
                spellId = PlayerBuffs(i).spellId

                If Spell(spellId).BuffType = BuffType.defense Then
                    GetPlayerItemDef = GetPlayerItemDef + Spell(spellId).Vital
                End If
            Next i
        End If

        Return GetPlayerItemDef
    End Function

    ''' <summary>
    ''' Reads the id and value in equipment slot eqSlot of player Index into an InvItemRec. Returns
    ''' Nothing when the player is not in game, when NotValid rejects SelectedChar against 3 or the
    ''' slot against 16, or on an exception.
    ''' </summary>
    Public Function GetPlayerEquip(Index As Integer, eqSlot As Equipment) As clsItem.InvItemRec
        Try
            If modPlayer.IsPlaying(Index) = False Then
                Return Nothing
            End If

            'range check
            If NotValid(SelectedChar, 3) Then
                Return Nothing
            End If
            If NotValid(CType(eqSlot, Integer), 16) Then
                Return Nothing
            End If
            GetPlayerEquip.num = Player(Index).equipment.normal(eqSlot).id
            GetPlayerEquip.value = Player(Index).equipment.normal(eqSlot).value

            Exit Function
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' True only when helmet, armor, gloves and shoes are all equipped and each item's MType equals
    ''' the Defense value minus 1; e.g. Defense value 2 needs MType 1 on all four. Any missing piece
    ''' or an exception gives False.
    ''' </summary>
    Public Function GetArmorBonus(Index As Integer, [Type] As Defense) As Boolean
        Dim armor(3) As Equipment, i As Integer
        Try
            armor(0) = Equipment.Helmet
            armor(1) = Equipment.Armor
            armor(2) = Equipment.Glove
            armor(3) = Equipment.Shoes

            For i = 0 To UBound(armor)
                If GetPlayerEquip(Index, armor(i)).num = 0 Then
                    Return False
                End If

                If Item(GetPlayerEquip(Index, armor(i)).num).MType <> CInt([Type]) - 1 Then
                    Return False
                End If
            Next

            Return True
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

        Return False
    End Function

End Module
