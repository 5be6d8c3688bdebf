' Gathers the client's named integer codes into one public module, so each enum here can be used
' across the project without the module prefix. Most enums number their members implicitly: a
' member with no value takes the previous value plus one, starting at 0 or at an explicit first
' value. A trailing Count-style member therefore holds the next free number. Alias members that
' reuse an earlier value sit after that member so the count stays put. Packet, window, key and
' timer ids are plain list positions, so inserting or reordering a member renumbers everything
' after it.
Imports ORPGClient.selrivel.client.[lib]
Public Module modEnumerations
''' <summary>
''' Slots run None 0 to Face 12, so Equipment_Count is 13. The numbering differs from Equipment,
''' where Weapon is 6 rather than 4, so the two never convert by integer.
''' </summary>
Public Enum CashEquipment
    None = 0
    Cape = 1
    Hat
    Neck
    Weapon
    Top
    Shield
    Ring
    Bottom
    Gloves
    Mount
    Shoes
    Face
    Equipment_Count
    ''' <summary>
    ''' Aliases come after Equipment_Count because a member without a value takes the previous value
    ''' plus one; an alias placed mid-list would make the next slot repeat an earlier number. Helmet
    ''' is 2 and Glove is 9.
    ''' </summary>
    Helmet = Hat
    Glove = Gloves
End Enum

''' <summary>
''' Map 0 through Whisper 6, so Count is 7, the number of channels.
''' </summary>
Public Enum ChatMod
    Map = 0
    Game
    Combat
    Buddies
    Party
    Trade
    Whisper
    Count
    ''' <summary>
    ''' Private is a keyword, hence the brackets; it shares 6 with Whisper.
    ''' </summary>
    [Private] = Whisper
End Enum

''' <summary>
''' Ids start at 1 and rise by one per member, so CFriendSelectionFromPrompt is 120 and Count is
''' 121. No member is 0, and inserting one renumbers every later id.
''' </summary>
Public Enum ClientPackets
    CRegister = 1
    CLogin
    CAddChar
    CUseChar
    CSayMsg
    ProfessionEnd
    DragItem
    CPlayerMsg
    CPlayerMove
    CPlayerDir
    CUseItem
    CAttack
    CHotkeys
    CPlayerInfoRequest
    CWarpMeTo
    CWarpToMe
    AdminTask
    ChangePassword
    UseMegaphone
    CClientRevision
    CMapData
    CNeedMap
    CMapGetItem
    CMapDropItem
    CMapRespawn
    ReportPlayer
    CBanList
    Enhancement
    CBanPlayer
    CSaveItem
    CSaveNpc
    CSaveShop
    CSaveSpell
    CSetAccess
    CWhosOnline
    TryOpenUI
    CSearch
    GetStats
    PlayerCommand
    CButton
    CSpells
    CCastSpell
    TakeCapture
    SwapSlots
    CSaveResource
    CCheckPing
    CUnequip
    CSpawnItem
    CTrainStat
    CSaveAnimation
    CRequestLevelUp
    CSetPlayerStoreItem
    CloseShop
    CBuyItem
    CSellItem
    CChangeBankSlots
    CDepositItem
    CWithdrawItem
    CCloseBank
    CAdminWarp
    CTradeRequest
    CAcceptTrade
    CDeclineTrade
    CTradeItem
    CUntradeItem
    CRequestUseChar
    CRequestNewChar
    CRequestDelChar
    CDefensa
    CSwapSpellSlots
    CHotbarChange
    CHotBarUse
    CSaveQuest
    CSelected
    CWhisper
    CPartyRequest
    ReplyPlayerInvitation
    CDeclineParty
    CGameResult
    CSaveProjectil
    CProjectilAttack
    CSaveMoral
    CRequestEditor
    CSaveCard
    CRequestData
    CSaveCrafting
    CSendCrafting
    CQuestTake
    CDeathType
    CSendTitle
    CDig
    CCreatePVP
    CSaveMapTopo
    CSendSteamTransaction
    CSaveCondition
    CSendChoice
    CSendInteraction
    CGetAdminInfo
    CBreakPoint
    CSaveConditionVar
    CSavePuzzle
    CSaveCombo
    LoginBack
    SendWarpMap
    LogOut
    UseCashItem
    GetPlayerInfo
    UpdatePlayerHonor
    UIBuddies
    DropCalaveras
    Coupon
    UICashShop
    FavAwards
    SelectMinigames
    DemoValue
    ForgeAction
    CancelAction
    CResetPassword
    CGetUsername
    CFriendSelectionFromPrompt
    Count
End Enum

''' <summary>
''' Zero-based, unlike Defense: DamageType.Magic (1) matches Defense.Magic (2) only after adding 1.
''' </summary>
Public Enum DamageType
    Phisic = 0
    Magic = 1
    Magical = Magic
End Enum

Public Enum Defense
    Phisic = 1
    Magic = 2
    Ranged = 3
End Enum

''' <summary>
''' Mask 1 to Mount 16, so count is 17 and None takes slot 0. Pickaxe reuses the Weapon slot, 6.
''' </summary>
Public Enum Equipment
    None = 0
    Mask = 1
    Cape
    Helmet
    Shoulder
    Necklace
    Weapon
    Armor
    Shield
    Earring
    Ring
    Legs
    Glove
    Stringuer
    Belt
    Shoes
    Mount
    count
    Pickaxe = Weapon
End Enum

Public Enum Flip
    Normal = 0
    Horizontal
    Vertical
End Enum

Public Enum GlobalMsgType
    Chat = 0
    Log
    Top
End Enum

''' <summary>
''' Each block of keys is contiguous: Bar1 to Bar16 are 8 to 23, UI1 to UI20 are 28 to 47, and JoyUp
''' to JoyR2 are 48 to 61. Bar1 + n - 1 therefore gives Bar n, so keep new keys out of the middle of
''' a block. MAX_CONTROLS is 64. The names after it are the UI keys' actions (the game menu order).
''' </summary>
Public Enum HotbarKeys
    Up = 0
    Down
    Left
    Right
    Action
    ControlMap
    ControlGet
    Shift
    Bar1
    Bar2
    Bar3
    Bar4
    Bar5
    Bar6
    Bar7
    Bar8
    Bar9
    Bar10
    Bar11
    Bar12
    Bar13
    Bar14
    Bar15
    Bar16
    ''' <summary>
    ''' ControlHP to Emoji (24 to 27) lie between the hotbar and UI blocks; a key added here shifts
    ''' UI1 and every joystick key.
    ''' </summary>
    ControlHP
    ControlMP
    Rotate
    Emoji
    UI1
    UI2
    UI3
    UI4
    UI5
    UI6
    UI7
    UI8
    UI9
    UI10
    UI11
    UI12
    UI13
    UI14
    UI15
    UI16
    UI17
    UI18
    UI19
    UI20
    JoyUp
    JoyDown
    JoyLeft
    JoyRight
    JoyStart
    JoySelect
    JoyButton1
    JoyButton2
    JoyButton3
    JoyButton4
    JoyL1
    JoyL2
    JoyR1
    JoyR2
    Tab
    Screenshot
    MAX_CONTROLS
    ''' <summary>
    ''' These aliases add no keys. Inventory to LockTarget cover UI1 to UI19, so UI20 (47) has no
    ''' action name.
    ''' </summary>
    Hotbar1 = Bar1
    Hotbar16 = Bar16
    LeftControl_Hp = ControlHP
    LeftControl_Mp = ControlMP
    LctrlKey = Action
    MoveBack = Rotate
    Inventory = UI1
    Spells = UI2
    Character = UI3
    Shop = UI4
    Party = UI5
    Quest = UI6
    Settings = UI7
    Bestiary = UI8
    Craft = UI9
    Achievements = UI10
    ShopInventory = UI11
    Newspaper = UI12
    Map = UI13
    OnlinesPlayer = UI14
    Professions = UI15
    WikiHelp = UI16
    ImmunitySkill = UI17
    SwitchSolar = UI18
    LockTarget = UI19
End Enum

Public Enum ItemMaterial
    etc = 0
    ore
    fish
    wood
    stone
    insect
    fruit
    Count
End Enum

''' <summary>
''' normal 0 through Masterful 14, count 15. Common (11) is a separate value from normal (0), not an
''' alias.
''' </summary>
Public Enum ItemRarity
    normal = 0
    collectible
    premium
    arena
    rare
    epic
    unique
    dojo
    mastery
    legendary
    mythic
    Common
    Extremely_Rare
    Very_Rare
    Masterful
    count
    ''' <summary>
    ''' Aliases share values, e.g. Raro is 4 and Legendario 9. Turning such a value back into a name
    ''' through the framework may return any of the names that share it.
    ''' </summary>
    Coleccionable = collectible
    PVP = arena
    Maestria = mastery
    Raro = rare
    Epico = epic
    Unico = unique
    Legendario = legendary
End Enum

Public Enum ItemString
    color = 0
    paperdollColor
End Enum

Public Enum LogEnum
    None
    Left
    Center
    Chat
End Enum

''' <summary>
''' Starts at 1, so Left is 1 and YButton 5; 0, the default of an unset MOUSE value, names no
''' button.
''' </summary>
Public Enum MOUSE
    Left = 1
    Right
    Middle
    XButton
    YButton
End Enum

Public Enum MapRankEnum
    Season = 0
End Enum

Public Enum MyConditionBool
    Blocked
    Count
End Enum

Public Enum MyDialogType
    Custom
    endQuestTask
    QuestAlready
    RequireFail
    QuestRequirement
    QuestStart
    RequireLevel
    LanguageText
    QuestEnd
    QuestHelp
End Enum

Public Enum MyItemBool
    noCast
    hpConsume
    Count
End Enum

''' <summary>
''' Zero-based, so Count (21) equals the number of entries, Light 0 to exp_lost 20.
''' </summary>
Public Enum MyItemInt
    Light
    Speed
    Critical
    Achievement
    SexReq
    Buff
    Npc
    Special
    buffDuration
    buffInterval
    HonorReq
    HPRegen
    MPRegen
    Enhancement
    Defense
    MagicDefense
    Texture
    Material
    animated_paperdoll
    luck
    exp_lost
    Count
End Enum

Public Enum MyItemScript
    none
    investigation
    megaphone
    bottle
    skullcheck
    gift
End Enum

Public Enum MyItemUInt16
    reqMentor
    hpMole
    mpReduce
    removeif
End Enum

Public Enum MyMapBool
    PlayerStore
End Enum

Public Enum MyMoralInt
    Color
    Ranking
End Enum

''' <summary>
''' Starts at Sprite 1, so Count is 24 although only 23 entries exist; index 0 has no name.
''' </summary>
Public Enum MyNpcInt
    Sprite = 1
    _spawnsecs
    damage
    _level
    _animation
    _dieanim
    _hp
    _exp
    Magic
    _movespeed
    _condition
    Pathfinding
    Calaveras
    Defense
    tile_Effect
    Achievement
    MagicDefense
    SpawnAtDeath
    SwitchVariable
    LocationMap
    zoom
    type
    projectile
    Count
End Enum

Public Enum MyNpcVec
    Location = 0
    Count
End Enum

Public Enum MyProjectilInt
    Type
    Buff
    ShieldBreaker
    projectile
    skill
    Count
End Enum

Public Enum MyQuestBool
    Secret
    Count
End Enum

Public Enum MyResourceInt
    Achievement
    ManaCost
    EXP
    levelReq
    lighting
    Count
End Enum

''' <summary>
''' No Count member; Defense, 19, is the highest value. The prf_ entries (11 to 16) run Digging,
''' Fishing, Mining, TreeCutting, which is not enumProfession's order, where Mining is 1 and Fishing
''' 3.
''' </summary>
Public Enum MyServerMod
    Experience
    Drop
    Dig
    Damage
    Heal
    Junk
    LostExp
    Party
    Profession
    CardDrop
    QuestExp
    prf_Digging
    prf_Fishing
    prf_Mining
    prf_TreeCutting
    prf_Exploring
    prf_Trade
    Prof7
    Prof8
    Defense

End Enum

''' <summary>
''' Total equals Count (2) and Hardcore equals Bronze (1).
''' </summary>
Public Enum MySkulls
    Normal
    Bronze
    Count
    Total = Count
    Hardcore = Bronze
End Enum

Public Enum MySpellBool
    CutGrass
    Master
    dir_based
    canUseWithTools
    Count
End Enum

''' <summary>
''' Critical 1 to Night 6, Count 7; 0 is no chance type.
''' </summary>
Public Enum MySpellChanceType
    Critical = 1
    ShieldBreaker
    Average
    HPSteal
    MPSteal
    Night
    Count
End Enum

Public Enum MySpellInt
    Projectil
    Master
    MasterCard
    MasterAP
    MasterStar
    EffectChance
    ProjectilCost
    DamageCount
    StopDuration
    Achievement
    SpellLink
    ChanceType
    ChanceValue
    frame_cast
    Count
End Enum

''' <summary>
''' Starts at 1: AwardReward 1, animation 3, Count 4.
''' </summary>
Public Enum MyTaskInt
    AwardReward = 1
    ReqCondition
    animation
    Count
End Enum

Public Enum PartyType
    Normal = 0
    Special
    Mirror
    Beginner
End Enum

''' <summary>
''' Classes run 1 to 6 and Archer is Hunter (4); a PlayerClass left at its default 0 names no class.
''' </summary>
Public Enum PlayerClass
    Knight = 1
    Stalker
    Mage
    Hunter
    Necromancer
    Druid
    Archer = Hunter
End Enum

''' <summary>
''' Human 1, Wolf 2, Fox 3; Noxus is Wolf.
''' </summary>
Public Enum PlayerRace
    Human = 1
    Wolf
    Fox
    Noxus = Wolf
End Enum

Public Enum ProjectilType
    Normal = 0
    Cross
End Enum

''' <summary>
''' Only four real values, normal 0 to dungeon 3. The members after dungeon rename them; Repetitive
''' and ADailyQuest are both 2.
''' </summary>
Public Enum QuestType
    normal = 0
    story
    special
    dungeon
    Main = story
    MainQuest = story
    Repetitive = special
    ADailyQuest = special
    Unique = normal
    SidequestAvailable = normal
    Legendary = dungeon
End Enum

''' <summary>
''' This enum starts at 0, so Count is 26.
''' </summary>
Public Enum RenderState
    Register = 0
    DelAcc
    Login
    GetCharacters
    CreateChar
    AddChar
    DelChar
    UseChar
    Init
    Menu
    Characters
    InGame
    Load
    Settings
    Credits
    ChangePassword
    Logo
    Account
    ResetPassword
    GetUsername
    Server
    Uploading
    GameLocked
    CloseApp
    Modules
    ModulesPlus
    Count
    ''' <summary>
    ''' Lobby is 9, NewChar 4, SelChar 10 and Account_Panel 17; placed after Count, they leave it at
    ''' 26.
    ''' </summary>
    Lobby = Menu
    NewChar = CreateChar
    SelChar = Characters
    Account_Panel = Account
End Enum

''' <summary>
''' Woodcutting 1 to Grass 4; Gather renames Grass and Shoal renames Fishing.
''' </summary>
Public Enum ResourceType
    Woodcutting = 1
    Mine
    Fishing
    Grass
    Gather = Grass
    Shoal = Fishing
End Enum

Public Enum ScreenPosition
    None
    Center
    CenterLeft
    CenterRight
    CenterTop
    CenterBottom
    LeftTop
    LeftBottom
    RightTop
    RightBottom
End Enum

''' <summary>
''' Ids start at 1 and follow list order: SProfessionExp is 160 and Count 161. A member inserted
''' mid-list renumbers the rest.
''' </summary>
Public Enum ServerPackets
    SAlertMsg = 1
    SLoginOk
    SClassesData
    SJoinGame
    SPlayerInvUpdate
    SPlayerWornEq
    PlayerVitals
    Coins
    SSkulls
    SPlayerStats
    SPlayerData
    SPlayerMove
    SNpcMove
    SPlayerDir
    SNpcDir
    SPlayerXY
    SAttack
    SNpcAttack
    SCheckForMap
    SMapData
    SMapItemData
    SMapNpcData
    SSteamAchievement
    SGlobalMsg
    SPlayerMsg
    SMapMsg
    SSpawnItem
    SUpdateItem
    SSpawnNpc
    SNpcDead
    SUpdateNpc
    SUpdateShop
    SUpdateSpell
    SSpells
    PlayerTimer
    SResourceCache
    SUpdateResource
    SSendPing
    SActionMsg
    SPlayerEXP
    SPlayerSprite
    SUpdateAnimation
    SAnimation
    SMapNpcVitals
    SCooldown
    SClearSpellBuffer
    SSayMsg
    SOpenShop
    SInspectPlayer
    SStunned
    SMapWornEq
    SBank
    SUpdateNewspaper
    SPlayerCurrent
    SClose
    STradeUpdate
    STradeStatus
    SGameData
    SHighIndex
    STarget
    SCharData
    SDefensa
    SUpdateQuest
    SPlayerQuest
    SSendTime
    SSolar
    SPlayerInvite
    SPartyUpdate
    SPartyVitals
    SBossMsg
    SPlayerXYMap
    SHandleProjectil
    SUpdateProjectil
    SUpdateMoral
    SFlash
    SEditor
    SUpdateCard
    SPlayerCards
    SUpdateCrafting
    SPlayerCrafting
    SPlayerDeath
    SConsoleMessage
    SPlayerDataType
    SBuffInfo
    SSpellAnim
    SBattleMsg
    SHandleNPCProjectil
    SMapSound
    SArrow
    SBandit
    SPlayerGameData
    SSendPvP
    SMapTopoData
    STopo
    SUpdateCondition
    SServerMsg
    SDailyCheck
    SSpawnMobItem
    SOpenPlayerStore
    SSendHour
    SSendBubble
    SSendChoice
    SClearChoice
    SGetAdminInfo
    SBreakPoint
    SUpdateMapEvent
    SSendConditionVar
    SSendPlayerVars
    SQuestMsg
    SUpdatePuzzle
    SUpdatePuzzleCache
    SPlayerList
    SCombo
    STutorial
    SPlayerElement
    SPlayerRank
    Earthquake
    SEventRank
    STravelInfo
    SLoginBackOK
    SPlayerUpdateAchievement
    SAwards
    SCharacterConfirm
    SOpenUI
    SLogOutOK
    SPlayerScore
    SPartyQuestInfo
    SDemoUpdateQuest
    SCashInvUpdate
    SPlayerInfoGet
    SPlayerHonor
    SPlayerBuddies
    SPlayerBuddiesAction
    STopoBreak
    SCouponStatus
    arenaBonus
    NpcBuffInfo
    Announcer
    OpenBackground
    SCouponReady
    ProfessionStart
    Modifier
    PlayerMaster
    URL
    SPlayerStatus
    PlayerConnected
    SServerStats
    GetModInfo
    SPlayerTrap
    ShowEmoticon
    SProfessionData
    SServerVars
    SCashShopData
    SBlockList
    SConstantData
    SUpdatePlayerProfile
    SPlayerKeys
    SItemData
    SOpenCashShop
    SProfessionExp
    Count
End Enum

''' <summary>
''' Shop 0 to Sell 9. Clinic and Barber rename different values (1 and 4), while Spell and
''' MasterSkill are both SkillMastery (3).
''' </summary>
Public Enum ShopType
    Shop = 0
    Hairstyle
    Forge
    SkillMastery
    Haircut
    Polymorphism
    Characters
    Exchanger
    Cica
    Sell
    Buy = Shop
    Clinic = Hairstyle
    Barber = Haircut
    Circus = Polymorphism
    Spell = SkillMastery
    MasterSkill = SkillMastery
End Enum

''' <summary>
''' DamageHP 0 to knockback 24, Count 25. The aliases after Count name Projectil 9, Buff 7, Warp 4
''' and Polymorphism 17.
''' </summary>
Public Enum SpellType
    DamageHP = 0
    DamageMP
    HealHP
    HealMP
    Warp
    Attack
    Shield
    Buff
    Resurrect
    Projectil
    Activation
    Topo
    Summon
    Earthquake
    Dash
    Tileburn
    Magnet
    Polymorphism
    Passive
    Trap
    Mount
    Combo
    Linear
    Detonation
    knockback
    Count
    AddProjectil = Projectil
    AddBuff = Buff
    Teleport = Warp
    Polymorph = Polymorphism
End Enum

''' <summary>
''' strength 1 to agility 6, count 7; Stat_Count equals count and will equals vitality (4).
''' </summary>
Public Enum Stats
    strength = 1
    endurance
    spirit
    vitality
    intelligence
    agility
    count
    Stat_Count = count
    will = vitality
End Enum

''' <summary>
''' Clear is None (0), the default of an unset TargetType.
''' </summary>
Public Enum TargetType
    None
    Player
    Npc
    Envinroment
    Resource
    Clear = None
End Enum

Public Enum Tool
    none
    sword
    bow
    staff
    rod
    hatchet
    pickaxe
    daggers
    net
    drill
End Enum

''' <summary>
''' CHAT is 1 and GUI_Count is 84, one past SPINNERWHEEL; clsMenuUI falls back to window 84.
''' The windows after GUI_Count start at 85, and max_UI is the highest window id.
''' </summary>
Public Enum UIEnum
    CHAT = 1
    HOTBAR
    KEYSETTING
    GUI_BARS
    INVENTORY
    SPELLS
    CHARACTER
    OPTIONS
    PARTY
    GUI_DESCRIPTION
    BUG
    SHOP
    BANK
    MASTERSKILL
    CURRENCY
    CUSTOMDIALOGUE
    ACHIEVEMENTS
    JOYSTICK
    QUESTBOOK
    GUI_QUESTDIALOGUE
    DIALOG
    WORLDMAP
    CASHINVENTORY
    PLAYERINFO
    COMBO
    CASHSHOP
    SETTINGS
    CREDITS
    RANK
    BESTIARY
    CALENDAR
    GUI_TITLES
    TUTORIAL
    CHANGEPASSWORD
    KNIGHT
    KEYBOARD
    QUESTLOG
    CRAFT
    GUI_GAMEMENU
    GUI_DEATH
    GUI_PVP
    TRADE
    GUI_TOPO
    MINIMAP
    UI_MENU_LOGIN
    UI_MENU_NEWCHAR
    UI_MENU_CHAR
    REGISTER
    SELECTCLASS
    MAGE
    EVENTS
    HUNTER
    HELP
    ESCAPEMENU
    BUDDIES
    CASHPOPUP
    RIGHTPLAYER
    STALKER
    MINIGAMES
    MASTER
    ELEMENTS
    URL
    BACKGROUND
    FORGE
    PROFESSION
    MODERATION
    NEWSPAPER
    MEGAPHONE
    ACCOUNT
    RESETPASSWORD
    GETUSERNAME
    DAILYCHECK
    HOLYRAIN
    HOLYRAINOWNER
    ARROWS
    PINS
    CONTENTGUIDE
    PLAYERSTORE
    EMOJIS
    DUNGEON
    FRIENDSELECTIONPROMPT
    STRENGTHGAME
    SPINNERWHEEL
    GUI_Count
    ''' <summary>
    ''' SERVER_SELECTION to STECH are 85 to 89. max_UI is tied to STECH by name, so a window added
    ''' after STECH lies above max_UI unless the alias is moved too.
    ''' </summary>
    SERVER_SELECTION
    MODULES
    MODULESPLUS
    MENU_BG
    STECH
    max_UI = STECH
End Enum

''' <summary>
''' HP 1, MP 2, SP 3, so Vital_Count is 4, one more than the three vitals.
''' </summary>
Public Enum Vitals
    HP = 1
    MP
    SP
    Vital_Count
End Enum

Public Enum _Attributes
    dodge = 0
    skull
    bronzeSkull
    expPenalty
End Enum

''' <summary>
''' none 0 to craft 14; Enchantment is enhance (12).
''' </summary>
Public Enum _CurrencyType
    none = 0
    drop
    sell
    deposit
    withdraw
    buy
    DropCalaveras
    trade
    TradeSkulls
    stat
    sellStore
    sellPrice
    enhance
    buyStore
    craft
    Enchantment = enhance
End Enum

Public Enum _ItemExtraStat
    fishing_Luck = 0
    exploring_AvoidDodge
    treecut_LootMagnet
End Enum

''' <summary>
''' Starts at 1, so _canPVP to dungeon are 1 to 25 and Count is 26.
''' </summary>
Public Enum _MapMoralBool
    _canPVP = 1
    _canCast
    _canUseItem
    _canLoseEXP
    _canDropItem
    _canPickupItem
    _isPartyQuest
    canRespawn
    canVitalRegen
    isEvent
    canPlayerBlock
    noManaCost
    canDrill
    isFestival
    leaveIfLogOut
    canSummon
    isOXZone
    Jail
    Dojo
    RespawnMap
    City
    Party
    noProjectileCost
    trade
    dungeon
    Count
End Enum

''' <summary>
''' Day 1 to lootShared 28, count 29; IsBoss is boss (3).
''' </summary>
Public Enum _NpcBool
    Day = 1
    Night
    boss
    _loop
    _static
    _showname
    _reqvar
    _inmortal
    Script
    hideName
    IgnoreDamage
    _event
    notBasicAttack
    Shop
    Chest
    Blacksmith
    MasterSkill
    Click
    MountSeller
    Zoom
    Dummy
    Dojo
    Festival
    staticDefense
    lootInventory
    noshade
    worldBoss
    lootShared
    count
    IsBoss = boss
End Enum

''' <summary>
''' Every value is explicit, so reordering lines changes no number; Count 3 equals the number of
''' types.
''' </summary>
Public Enum _NpcType
    Physical = 0
    Magical = 1
    Ranged = 2
    Count = 3
End Enum

Public Enum _PlayerDataType
    recipes = 1
    hotbar
    inventory
    cards
    emoji
    profession
    bank
    pin
    playerStore
End Enum

Public Enum _WeakThanType
    ''' <summary>
    ''' Class is a keyword, hence the brackets; type is 2.
    ''' </summary>
    [class] = 1
    type
End Enum

Public Enum enumProfession
    Digging = 0
    Mining
    TreeCutting
    Fishing
    Exploration
    Trade
End Enum

''' <summary>
''' Empty is 1 and TimerCount is 28, one past NpcWalk.
''' </summary>
Public Enum tmr
    Empty = 1
    GIFLoad
    Critical
    Drill
    Cadena
    npcLoop
    Sprites
    Water
    ''' <summary>
    ''' Null is an ordinary member with value 9, not a null value.
    ''' </summary>
    Null
    GIFMap
    GIFMapB
    GIFNA
    GIFNAB
    GIFNAC
    NpcBook
    Frame
    PickUp
    Defense
    ReUseDrill
    DialogCursor
    Resource
    spaceButton
    npcFlyAnim
    pTimer
    WaitForMap
    Stun
    NpcWalk
    TimerCount
End Enum

End Module
