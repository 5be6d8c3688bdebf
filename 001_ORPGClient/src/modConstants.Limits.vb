Partial Module modConstants
    ' Target kinds of MyTargetType, chat bubbles and animation locks (the TargetType values).
    Public Const TARGET_TYPE_PLAYER As Byte = TargetType.Player
    Public Const TARGET_TYPE_NPC As Byte = TargetType.Npc

    ' GUI texture (Tex_UI index) of the full-screen black overlay, after the last numbered one.
    Public Const UI_BLACK As Integer = 234

    ' Font id (FontData index) of the small bar font.
    Public Const FontSmall As Byte = 3

    Public Const MAX_BYTE As Byte = Byte.MaxValue
    ' Mouse action code after HANDLE_MOUSE_WHEEL.
    Public Const HANDLE_MOUSE_MOVE As Byte = 5
    ''' <summary>
    ''' Emoticons() holds the emoji sheet entries 0 to 255; the command lookup walks 1 to 255.
    ''' </summary>
    Public Const MAX_EMOJISHEET As UShort = 255
    ''' <summary>
    ''' The tables below are sized MAX - 1, so each holds MAX entries, 0 to MAX - 1, and the
    ''' packet loops that fill them run from 1 to MAX - 1.
    ''' </summary>
    Public Const MAX_AWARD_INTERFACE As UShort = 256
    Public Const MAX_NEWAWARDS As UShort = 256
    Public Const MAX_BUFFS As Byte = MAX_PLAYER_BUFF + 1
    Public Const MAX_MASTERIES As Byte = MAX_PLAYER_MASTERCARD + 1
    Public Const MAX_HOTBAR As Byte = MAX_PLAYER_HOTBAR + 1
    Public Const MAX_BANKS_TOTAL As UShort = MAX_BANK_PREMIUM_SLOTS + 1
    Public Const MAX_CASHSHOP_CATES As Byte = 26
    ' Ten upgrades per profession, six enhancement upgrades per item, three animated texts.
    Public Const MAX_UPGRADE As Byte = 10
    Public Const MAX_ENHANCE As Byte = 6
    Public Const MAX_ANIMTEXT As Byte = 3
    ''' <summary>
    ''' Inclusive bounds: these tables are sized MAX, giving MAX + 1 entries.
    ''' </summary>
    Public Const MAX_CRAFT_ITEM As Byte = 3
    Public Const MAX_CASH_CATEGORIES As Byte = 10
    Public Const MAX_RANK_SECTION As Byte = MyRankType.Count - 1
    Public Const PLAYER_BLOCKLIST_LIMIT As Byte = 50
    ''' <summary>
    ''' LoadFileQuestTalk reads talks 1 to 255 with 25 lines each, counted from 1.
    ''' </summary>
    Public Const MAX_QUESTS_TALK As UShort = 256
    Public Const MAX_QUEST_TALK_LINE As Byte = 26
End Module
