Partial Module modEnumerations
''' <summary>
''' Facing direction, as stored in .dir and sent on the wire: the same values as DIR_UP to
''' DIR_RIGHT (0 to 3) and as HotbarKeys.Up to Right.
''' </summary>
Public Enum DirectionType As Byte
    Up = DIR_UP
    Down = DIR_DOWN
    Left = DIR_LEFT
    Right = DIR_RIGHT
End Enum

''' <summary>
''' Item(n).Type, in the order of the item editor's type list (the ITEM_TYPE_* codes). MagicBook
''' is the editor's "Book", Potion its "Consume", Teleport its "Warp", Premium its "Special",
''' ArrowPack its "Combo" slot (ITEM_TYPE_ARROWPACK), Etc is type 0 and Manual the "Script" type.
''' </summary>
Public Enum TypeOfItem
    Etc = ITEM_TYPE_NONE
    Weapon = ITEM_TYPE_WEAPON
    Armor = ITEM_TYPE_ARMOR
    Helmet = ITEM_TYPE_HELMET
    Legs = ITEM_TYPE_LEGS
    Cape = ITEM_TYPE_CAPE
    Glove = ITEM_TYPE_GLOVE
    Ring = ITEM_TYPE_RING
    Mask = ITEM_TYPE_MASK
    Shoulder = ITEM_TYPE_SHOULDER
    Earring = ITEM_TYPE_EARRING
    Necklace = ITEM_TYPE_NECKLACE
    MagicBook = ITEM_TYPE_STRINGUER
    Belt = ITEM_TYPE_BELT
    Mount = ITEM_TYPE_MOUNT
    Shoes = ITEM_TYPE_SHOES
    Shield = ITEM_TYPE_SHIELD
    Potion = ITEM_TYPE_CONSUME
    Key = ITEM_TYPE_KEY
    Manual = ITEM_TYPE_SCRIPT
    Spell = ITEM_TYPE_SPELL
    Recipe = ITEM_TYPE_RECIPE
    Arrow = ITEM_TYPE_ARROW
    Teleport = ITEM_TYPE_WARP
    Pvp = ITEM_TYPE_PVP
    Buff = ITEM_TYPE_BUFF
    Bait = ITEM_TYPE_BAIT
    Master = ITEM_TYPE_MASTER
    Premium = ITEM_TYPE_SPECIAL
    Forge = ITEM_TYPE_FORGE
    Insect = ITEM_TYPE_INSECT
    ArrowPack = ITEM_TYPE_ARROWPACK
    Enhancement = ITEM_TYPE_ENHANCEMENT
    GiftBox = ITEM_TYPE_GIFTBOX
    Artifact = ITEM_TYPE_ARTIFACT
End Enum

''' <summary>
''' Player access level (GetPlayerAccess). Admin is PLAYER_ADMIN (4), the highest level the code
''' checks for; Creator is the same level.
''' </summary>
Public Enum AccessLevel
    Player = PLAYER_NORMAL
    CharacterModifier = PLAYER_MOD
    Guide = 2
    Admin = PLAYER_ADMIN
    Creator = Admin
End Enum

''' <summary>
''' First byte of SGetAdminInfo: which admin list follows.
''' </summary>
Public Enum ADMIN_SWITCH
    ADM_MAP = 0
    ADM_PUZZLE
    ADM_PARTY_QUEST
    ADM_ELEMENT
    ADM_LEVEL
End Enum

''' <summary>
''' Animation ids played by the client itself.
''' </summary>
Public Enum Animations
    ShieldBreak = 1
End Enum

''' <summary>
''' Dialogue kinds sent in the choice packet (Choice.DialogType).
''' </summary>
Public Enum ChoiceEnum
    DIALOG_MSG = 0
    DIALOG_MSG_QUEST_END
    DIALOG_MSG_QUEST
    DIALOG_MSG_TALK
    DIALOG_MSG_ALWAYS
    DIALOG_MSG_QUEST_COMPLETED
    DIALOG_YESNO_MSG
    QUEST_AVAILABLE
    TALK
    Quest_ACCEPT_MSG
End Enum

''' <summary>
''' Item(n).Tool. Values 0 to 9 are the Tool enum's; the tools it lacks follow from 10.
''' </summary>
Public Enum ToolType
    Pole = Tool.rod
    Pickaxe = Tool.pickaxe
    Gun = 10
    Hammer
    Torch
    Herramienta
    Arpon
    Rastrillo
    Horno
    Pie_de_Cabra
End Enum

''' <summary>
''' Item(n).Tool values as CheckAttack names them (Tool values).
''' </summary>
Public Enum TemporaryTool
    ToolBow = Tool.bow
    ToolFish = Tool.rod
    Toolaxe = Tool.hatchet
    ToolPick = Tool.pickaxe
    ToolCutt = Tool.daggers
End Enum

''' <summary>
''' Item(n).Tool values of the farming and fishing tools (Tool and ToolType values).
''' </summary>
Public Enum ToolCategory
    Fishing = Tool.rod
    Hoe = ToolType.Rastrillo
    Scythe = ToolType.Herramienta
    WateringCan = ToolType.Arpon
End Enum

''' <summary>
''' Second field of SPlayerData: which block of the player's data follows.
''' </summary>
Public Enum PACKAGE_TYPE
    YourPlayerGD = 0
    YourLocalGD
    YourSaveGD
    YourCardGD
    YourEmoticonGD
    YourProfessionsGD
    YourBankGD
    YourPinGD
    YourStoreGD
End Enum

''' <summary>
''' State field of SSendPvP.
''' </summary>
Public Enum PlayerPVP
    Request = 0
    Accept
    Canceled
    Deny
    Close
    Win
End Enum

''' <summary>
''' Change kind of SPlayerList.
''' </summary>
Public Enum PacketList
    Clear = 0
    PlayerChange
    Quit
End Enum

''' <summary>
''' First byte of GetModInfo.
''' </summary>
Public Enum MODINFO
    Reports = 0
    OXGame
End Enum

''' <summary>
''' Effect kind of the map effect packet.
''' </summary>
Public Enum FX_TYPE
    flash = 0
    spawn
End Enum

''' <summary>
''' PlayerQuest(n).Status: 0 not taken, 1 in progress, 2 completed (the values the quest log and
''' the tutorial compare with).
''' </summary>
Public Enum QuestStatus
    Available = 0
    Started = 1
    InProcess = Started
    Completed = 2
    Unlocked = 3
End Enum

''' <summary>
''' Map(n).ParallaxType, after the editor's list (None, Static, Vertical, Horizontal, Water).
''' UpLeft (diagonal) has no entry in that list.
''' </summary>
Public Enum ParallaxType
    None = 0
    [Static]
    Up
    Left
    Simetric
    UpLeft
End Enum

''' <summary>
''' Map event drawing mode (MapEventRec.Mode): 0 draws an NPC sheet.
''' </summary>
Public Enum Mode
    Npc = 0
    Resource
    Emotion
End Enum

''' <summary>
''' Bitmap font ids (FontData index). 0 is the default font; the ids 1 to 11 are used as plain
''' numbers elsewhere, so the named ones follow them. light_normal and medium are passed where
''' DrawFonte takes Leng, where 0 means the whole message.
''' </summary>
Public Enum FontType
    light_normal = 0
    medium = 0
    TeamSpeak10 = 12
    Prog_6
    Aerial08
    TeamSpeak8
    DFBPix8
    Tahoma7
    Bold
End Enum

''' <summary>
''' SFML fonts of DrawText (Font index).
''' </summary>
Public Enum FontEnum
    Georgia_16px_Bold = 2
End Enum

''' <summary>
''' DrawText FontStyle: 0 regular, 1 bold, 2 italic, 3 outlined.
''' </summary>
Public Enum FontRenderer
    NormalText = 0
    Bold
    Italic
    QuadBezier
End Enum

''' <summary>
''' Tex_Misc sheets of the button and menu icons. Sheets up to 46 are used by number elsewhere,
''' so these follow them.
''' </summary>
Public Enum Icons
    ResetPoints = 47
    Skills
    Forms
    Menu
End Enum

''' <summary>
''' Right-side log entry kinds, as DrawRightLog draws them. Icons of kind 8 come from
''' Tex_Misc(icon + 2).
''' </summary>
Public Enum RightChatEnum
    Quest = 0
    Spell
    Kill
    Legendary
    Repetitive
    Item
    Achievement
    Battle
    MiscIcon
    Element = MiscIcon
    Player = MiscIcon
End Enum

''' <summary>
''' Ranking kind of SPlayerRank that carries the PVP list; other values are MyRankType kinds.
''' </summary>
Public Enum RankEnum
    PVP = MyRankType.ByPVP
End Enum

''' <summary>
''' Spell slot ranges searched by FindOpenSpellSlot.
''' </summary>
Public Enum SkillCategory
    SkillSet = 0
    Spell
    Vip
End Enum

''' <summary>
''' Item(n).Int(MyItemInt.Special) of a mount item.
''' </summary>
Public Enum MountTypes
    Horse = 0
    Gryphon
End Enum

''' <summary>
''' Damage font skins (Tex_Fonts index); CreateNumber's default is 3.
''' </summary>
Public Enum DamageSkin
    Text = 0
    Normal = 3
End Enum

''' <summary>
''' Cash shop pop-up states (CashShopPopUpType).
''' </summary>
Public Enum CashShopPopUpTypeS
    Disable = 0
    UseCoupon = 3
End Enum

''' <summary>
''' Choice sent by SendDeathType.
''' </summary>
Public Enum DeathType
    Hospital = 1
End Enum

''' <summary>
''' Tile types that only the client names; they follow the TILE_TYPE_* codes.
''' </summary>
Public Enum Tile_Type
    SafeStep = TILE_TYPE_PVPFREE + 1
End Enum

''' <summary>
''' Tile Data2 of a crafting tile.
''' </summary>
Public Enum CraftType
    WorkBench = 1
    ForgeRing
End Enum

''' <summary>
''' Spells the client recognises by number.
''' </summary>
Public Enum SpellDefine
    TormentaInfinita = 1
End Enum

''' <summary>
''' Quest numbers the client checks by number.
''' </summary>
Public Enum Quest_Clone
    PARABELLET_KILL = 1
End Enum

''' <summary>
''' Player variables (PlayerVars index) the client reads.
''' </summary>
Public Enum PlayerVariable
    Tutorial = 1
End Enum

''' <summary>
''' Tex_Bars index of the profession bars.
''' </summary>
Public Enum EnumBarType
    Fishing = 1
End Enum

''' <summary>
''' Left edge, in pixels, of the bar cells in the profession bar texture.
''' </summary>
Public Enum EnumTextureX
    FishingBar = 0
End Enum

''' <summary>
''' Stat entries of an item's stat array (bank and trade copies): one per stat.
''' </summary>
Public Enum StatType
    Strength = Stats.strength
    Count = Stats.count - 1
End Enum

''' <summary>
''' Special player types (Player.type): above Normal is a mentor.
''' </summary>
Public Enum PlayerType
    Normal = 0
    Mentor
End Enum

''' <summary>
''' Text alignment ids of DrawFonte and DrawUITitle.
''' </summary>
Public Enum TextAlignment
    TopLeft = 0
    Center
End Enum

''' <summary>
''' Resource kinds of the resource drawing (the ResourceType values).
''' </summary>
Public Enum ResourceTypeEnum
    tree = ResourceType.Woodcutting
End Enum

''' <summary>
''' MapResource(n).ResourceState: 0 standing.
''' </summary>
Public Enum ResourceState
    Alive = 0
    Death
End Enum

''' <summary>
''' Region ids (Map.Region, MapRegion index).
''' </summary>
Public Enum WayPointType
    CashShop = 1
    MentorHouse
End Enum

''' <summary>
''' Display kinds of the damage number packet: 2 splits the value at the tile, NpcTarget splits it
''' at the raw position.
''' </summary>
Public Enum Enum_Target
    NpcTarget = 3
End Enum

''' <summary>
''' Paperdoll slots of a character sent in the character list: the equipment slots 1 to 16.
''' </summary>
Public Enum CharacterEnum
    aPaperdoll_Count = Equipment.count
End Enum

''' <summary>
''' NPC damage formula inputs, as Npc(n).int indexes.
''' </summary>
Public Enum _Npc
    Speed = MyNpcInt._movespeed
    MaxSTR = MyNpcInt.damage
    MaxINT = MyNpcInt.Magic
    Def = MyNpcInt.Defense
End Enum

''' <summary>
''' PlayerHotkeys indexes (HotbarKeys values) that only the editor names.
''' </summary>
Public Enum UIHotkey
    EditorMinimap = HotbarKeys.Screenshot
End Enum

''' <summary>
''' Options buttons (Buttons index) of the two screen modes.
''' </summary>
Public Enum ButtonType
    Windowed = 153
    Fullscreen = 290
End Enum

''' <summary>
''' Escape menu button count, drawn and handled as buttons 1 to 5; Exit is the last.
''' </summary>
Public Enum EscapeMenuButton
    [Exit] = 5
End Enum

''' <summary>
''' Short names of the six stat modifiers of an item, in the order of its stat array
''' (clsItem.EnhancementUpgrade).
''' </summary>
Public Enum Mod_Symbols
    STR = 0
    [END]
    SPI
    VIT
    INT
    AGI
End Enum

End Module
