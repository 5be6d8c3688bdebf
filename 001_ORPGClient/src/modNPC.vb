''' <summary>
''' Turns an NPC's stat entries into combat numbers. Physical damage comes from MaxSTR times 1.25
''' plus Speed times 1.25, and magic damage from MaxINT times 1.35 plus the same speed term. Defense
''' is Def times 1.5 plus half of Speed. Each result is scaled by 0.8. GetNpcDamage rolls
''' CanNpcCritical and multiplies by 1.8 on a hit, but only when Dynamic is False. Intermediate
''' values land in whole-number variables, so they round. For example, MaxSTR 20 and Speed 10 give
''' 25 and 12, since 12.5 rounds to even. Then 37 times 0.8 gives 30, or 54 on a critical.
''' </summary>
Module modNPC
    Public Enum _NpcCategory

        none = 0

        shop

        verify

        cancel

        storage

        smithy

        mastery

        mount

        dojo

        festival

        jewelry

        mine

        pins

    End Enum

    Public Enum NpcTileEnum
        None = 0
        Slime = 1
        Fire = 2
        Spell = 3
    End Enum

    Public Enum _NpcScript

        projectile = 1

        crossprojectile

        earthquake

        summon

        warp

        Count

    End Enum

    Public Const MAX_NPC_BUFFS As Byte = 5

    Public Const MAX_NPC_TILE As Byte = 40

    Public Const MAX_NPC_DROPS As Byte = 16

    Public Const MAX_NPC_QUESTS As Byte = 5

    Public Const MAX_NPC_WEAKTHAN As Byte = 0

    Public Const MAX_NPC_SCRIPTS As Byte = 5

    Public Function CanNpcCritical(ByVal npcId As UInt16) As Boolean
        Dim MaxCrit As Int64
        Dim CritChance As Int64
        Dim result As Boolean = False

        ' Higher speed shrinks the roll range, so a 1 comes up more often; speed 10 gives rand(1,
        ' 30). From speed 25 up, the upper bound is held at 1.
        MaxCrit = Npc(npcId).int(_Npc.SPEED) * 2
        CritChance = rand(1, Math.Max(1, 50 - MaxCrit))

        If CritChance = 1 Then
            result = True
        End If

        Return result

    End Function
    Public Function GetNpcMagicDamage(ByVal npcId As UInt16) As Integer
        Dim IntDamage, BaseDamage, Damage As Integer
        IntDamage = Npc(npcId).int(_Npc.MaxINT) * 1.35
        BaseDamage = Npc(npcId).int(_Npc.Speed) * 1.25
        Damage = (IntDamage + BaseDamage) * 0.8
        GetNpcMagicDamage = Damage
    End Function
    Public Function GetNpcDamage(ByVal npcId As UInt16, ByVal Dynamic As Boolean) As Long
        Dim StrDamage, BaseDamage As Integer, Damage As Long
        StrDamage = Npc(npcId).int(_Npc.MaxSTR) * 1.25
        BaseDamage = Npc(npcId).int(_Npc.Speed) * 1.25
        Damage = (StrDamage + BaseDamage) * 0.8
        ' crit damage
        If Not Dynamic AndAlso CanNpcCritical(npcId) Then
            Damage = Damage * 1.8
        End If
        GetNpcDamage = Damage
    End Function
    Public Function GetNpcDef(ByVal npcId As UInt16) As Long
        Dim DefC As Long
        Dim BaseDef As Long
        Dim Def As Long

        DefC = Npc(npcId).int(_Npc.Def)

        BaseDef = Npc(npcId).int(_Npc.Speed) * 0.5

        Def = DefC * 1.5 + BaseDef

        Def = Def * 0.8

        Return Def
    End Function

End Module
