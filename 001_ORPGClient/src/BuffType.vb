Public Module modBuffs

    ''' <summary>
    ''' Values follow declaration order from HEAL_HP = 1, so BLEED is 36 and Count 45. Inserting a
    ''' member shifts every later value. No member is 0.
    ''' </summary>
    Public Enum BuffType As Integer
        None = 0
        HEAL_HP = 1
        HEAL_MP
        defense
        damage
        magicDamage
        confuse
        blind
        mute
        BURN
        FREEZE
        tired
        elementChance
        POISON
        electrocute
        speedDown
        speedUp
        elementDamage
        critical
        dodge
        magicDefense
        inmuneStun
        removePoison
        criticalDamage
        hide
        nature
        swapMagicToDefense
        swapDefenseToMagicDefense
        reduceDamage
        reduceMagicDamage
        increaseHP
        increaseMP
        inmuneBurn
        death
        warp
        alternatePotion
        BLEED
        blessing
        inmovility
        BUFF_DAMAGE
        BUFF_MP_REGEN
        BUFF_HP_REGEN
        BUFF_SP_REGEN
        BUFF_MAGIC_FIND
        BUFF_EXP
        Count
    End Enum

End Module
