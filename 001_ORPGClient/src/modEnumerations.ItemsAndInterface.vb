Partial Module modEnumerations

''' <summary>
''' Item(n).Type under the names the game screens use. The values are the ITEM_TYPE_* codes; the
''' kinds those codes lack follow from 35. Rings is only used as the upper end of the equipment
''' range (Weapon To Rings).
''' </summary>
Public Enum ItemType
    NoneType = ITEM_TYPE_NONE
    Weapon = ITEM_TYPE_WEAPON
    Armor = ITEM_TYPE_ARMOR
    Helmet = ITEM_TYPE_HELMET
    Rings = ITEM_TYPE_RING
    Mount = ITEM_TYPE_MOUNT
    Shields = ITEM_TYPE_SHIELD
    Potion = ITEM_TYPE_CONSUME
    key = ITEM_TYPE_KEY
    Scripted = ITEM_TYPE_SCRIPT
    Item = ITEM_TYPE_SCRIPT
    Spells = ITEM_TYPE_SPELL
    recipe = ITEM_TYPE_RECIPE
    Arrow = ITEM_TYPE_ARROW
    Bait = ITEM_TYPE_BAIT
    Forge = ITEM_TYPE_FORGE
    Enhancement = ITEM_TYPE_ENHANCEMENT
    Enchantment = ITEM_TYPE_ENHANCEMENT
    RandomBox = ITEM_TYPE_GIFTBOX
    Artifact = ITEM_TYPE_ARTIFACT
    Currency = 35
    Paperdoll
    BAG
    Crafting
    Haircut
    pets
    Cosmetic
    Food
    weaponskin
    francotirador
    Runes
    glider
    Wall
End Enum

''' <summary>
''' Player class under the names of the class screens, as PlayerClass values (GetClassName). The
''' four playable classes are Master/Knight (1), Warrior/Stalker (2), Enchanter/Mage (3) and
''' Ranger/Hunter (4): the class windows KNIGHT, STALKER, MAGE and HUNTER and the button swap in
''' Input_MenuCreateCharacter pair them so.
''' </summary>
Public Enum ClassType
    Knight = PlayerClass.Knight
    Master = PlayerClass.Knight
    KnightFree = PlayerClass.Knight
    Swordsman = PlayerClass.Knight
    Warrior = PlayerClass.Stalker
    Guerrier = PlayerClass.Stalker
    Bandit = PlayerClass.Stalker
    Rogue = PlayerClass.Stalker
    HackAndSlash = PlayerClass.Stalker
    Mage = PlayerClass.Mage
    Enchanter = PlayerClass.Mage
    Magician = PlayerClass.Mage
    Cleric = PlayerClass.Mage
    Archer = PlayerClass.Hunter
    Ranger = PlayerClass.Hunter
    Hunter = PlayerClass.Hunter
    Ancient = PlayerClass.Hunter
    Berserk = PlayerClass.Necromancer
    Alchemist = PlayerClass.Druid
    Count
End Enum

''' <summary>
''' Class numbers under the names of the spell and quest screens (PlayerClass values; None is no
''' class).
''' </summary>
Public Enum ClassEnum
    None = 0
    Begger = 0
    Warrior = PlayerClass.Knight
    Thief = PlayerClass.Stalker
    Mage = PlayerClass.Mage
    Archer = PlayerClass.Hunter
End Enum

''' <summary>
''' Player sex as GetSex and createChar.SexSelect hold it.
''' </summary>
Public Enum SexType
    Male = 0
    Female
End Enum

''' <summary>
''' Key-binding slots (PlayerHotkeys index, the HotbarKeys numbering) and mouse names of the key
''' setting, master skill and megaphone screens. togglePacketLoss and togglePanorama each start a
''' block of eight slots (Bar1 and Bar9), FaceLeft a block of four.
''' </summary>
Public NotInheritable Class E
    Public Enum Keys
        Up = HotbarKeys.Up
        Down = HotbarKeys.Down
        Left = HotbarKeys.Left
        Right = HotbarKeys.Right
        Slot = HotbarKeys.Action
        ShortcutsUI = HotbarKeys.Screenshot
        PickUp = HotbarKeys.ControlGet
        Run = HotbarKeys.Shift
        togglePacketLoss = HotbarKeys.Bar1
        toggleWater
        toggleWeather
        toggleUI
        toggleShadows
        toggleDarkness
        toggleFog
        toggleSFX
        togglePanorama = HotbarKeys.Bar9
        FaceLeft = HotbarKeys.ControlHP
        UI_Inventory = HotbarKeys.UI1
        UI_Skills
        UI_Stats
        UI_Pets
        UI_Guilds
        UI_Quests
        UI_Options
        UI_SocketMount
        UI_Titles
        UI_Achievements
        UI_Guis
        UI_Close
        UI_Friends = HotbarKeys.OnlinesPlayer
        Delete = HotbarKeys.UI17
        Pause
        [Resume]
        CancelBuff
        JoystickUp = HotbarKeys.JoyUp
        JoystickDown
        JoystickLeft
        JoystickRight
        JoystickR3
        JoystickSelect
        JoystickA
        JoystickB
        JoystickX
        JoystickL3
        JoystickLB
        JoystickLT
        JoystickRB
        JoystickRT
        Target = HotbarKeys.Tab
        Screenshot = HotbarKeys.Tab
    End Enum
End Class

''' <summary>
''' Gamepad button codes stored as a gamepad slot's KeyCode. 0 means unset, so they start at 1.
''' </summary>
Public Enum JoystickType
    JoystickA = 1
    JoystickB
    JoystickX
    JoystickY
    JoystickLB
    JoystickRB
    [Select]
    Start
    L3
    R3
    JoystickLT
    JoystickRT
    JoystickUp
    JoystickDown
    JoystickLeft
    JoystickRight
End Enum

''' <summary>
''' Language text ids (Lang values) of the profession log, the character creation stats and the
''' login and user-name screens. The six profession names run MsgPProfession (ids 0-3), MsgPRace
''' (4) and MsgPClass (5).
''' </summary>
Public Enum MsgType
    MsgEXPProfession = Lang.log_ProfessionExp
    MsgLevelUp = Lang.log_ProfessionLevelUp
    MsgPProfession = Lang.profession_Digging
    MsgPRace = Lang.profession_Exploring
    MsgPClass = Lang.profession_Trade
    stats_Atk = Lang.gAttackStat
    stats_Def = Lang.gDefenseStat
    stats_Int = Lang.gIntelligenceStat
    stats_Spd = Lang.AgilityStat
    Msg_Email = Lang.register_Email
    Msg_AccountEmail = Lang.register_Email
    Msg_Password = Lang.menuPassword
    Msg_SaveUsername = Lang.menuSaveID
    Msg_CaptchaText = Lang.register_Captcha
End Enum

''' <summary>
''' Language text ids (Lang values) the daily check and world map screens read.
''' </summary>
Public Enum lang_interface
    dailyClaimAlreadyClaimed = Lang.dailycheck_AlreadyChecked
End Enum

Public Enum TextID
    NoLand = Lang.worldmap_LocationUnavailable
End Enum

''' <summary>
''' Menu steps passed to MenuState (RenderState values: 2 logs in, 5 sends the new character, 17
''' (account panel) and 13 open screens, 19 sends the user-name request).
''' </summary>
Public Enum MenuStateType
    ClassSelect = RenderState.Login
    CharacterCreate = RenderState.AddChar
    GameInit = RenderState.Account
    Options = RenderState.Settings
    GetUserName = RenderState.Account
    SendGetUsername = RenderState.GetUsername
End Enum

''' <summary>
''' Menu screens under their window names (MenuGUIs values): the creation screen, the login screen
''' and the register screen.
''' </summary>
Public Enum InterfaceWindow
    UI_CreateAccount = RenderState.Register
    UI_Charselect = RenderState.CreateChar
    UI_Login = RenderState.Menu
    UI_MainMenu = RenderState.Menu
End Enum

''' <summary>
''' Button states and mouse actions of the login, user-name and character creation screens:
''' Down and Up are the mouse action codes, Empty and Pressed the Buttons().state values.
''' </summary>
Public Enum ButtonInputState
    Empty = 0
    Down = InputTypes.MouseDown
    Up = InputTypes.MouseUp
    Pressed = 2
End Enum

''' <summary>
''' Mouse actions of the key setting, master skill and megaphone screens. No caller sends
''' MouseDownRepeat; it takes the next free action code.
''' </summary>
Public Enum InputType
    MouseDown = InputTypes.MouseDown
    MouseUp = InputTypes.MouseUp
    MouseDoubleClick = InputTypes.DoubleClick
    MouseDownRepeat = HANDLE_MOUSE_MOVE + 1
End Enum

''' <summary>
''' Npc().Int / Npc().bool slots under the names of the bestiary and quest screens. Bool slot 0 is
''' the one _NpcBool leaves free (Day is 1); it holds IsPercentDamage.
''' </summary>
Public Enum NpcTowerConst
    IsPercentDamage = 0
    Sprite = MyNpcInt.Sprite
    [Static] = _NpcBool._static
    Level = MyNpcInt._level
    Exp = MyNpcInt._exp
    Damage = MyNpcInt.damage
    MagicDamage = MyNpcInt.Magic
    Def = MyNpcInt.Defense
End Enum

Public Enum NpcDataInt
    Sheet = MyNpcInt.Sprite
End Enum

Public Enum NpcConst
    Max_HP = MyNpcInt._hp
End Enum

''' <summary>
''' Npc().Vec holds one slot (MyNpcVec.Location); the quest portrait offset reads that slot.
''' </summary>
Public Enum NpcDataVec
    Portrait = MyNpcVec.Location
End Enum

''' <summary>
''' Quest().Bool holds one slot (MyQuestBool.Secret); the available-quest list reads that slot.
''' </summary>
Public Enum TaskDataBool
    Completed = MyQuestBool.Secret
End Enum

''' <summary>
''' Spell().Int slots of a master skill (MySpellInt values).
''' </summary>
Public Enum MasterSkillVariables
    reqitem = MySpellInt.Master
    monstercard = MySpellInt.MasterCard
    exp = MySpellInt.MasterAP
    Spell = MySpellInt.SpellLink
End Enum

''' <summary>
''' Item().UInt16 slots (MyItemUInt16 values).
''' </summary>
Public Enum ItemInt16
    Mentor = MyItemUInt16.reqMentor
    MoleHp = MyItemUInt16.hpMole
    MP_Reduction = MyItemUInt16.mpReduce
End Enum

Public Enum cItem
    Data2 = MyItemInt.Npc
End Enum

Public Enum HaircutVariables
    type = MyItemInt.Special
End Enum

''' <summary>
''' Spell().BuffType values the spell description names (modBuffs.BuffType).
''' </summary>
Public Enum BuffTypeEnum
    Defense = BuffType.defense
    MANA = BuffType.magicDefense
    Evasion = BuffType.dodge
    Critico = BuffType.critical
    Poison = BuffType.POISON
    Blind = BuffType.blind
End Enum

''' <summary>
''' Consumable buff kinds (Item().Int(ItemInt.ConsumableMode)) as modBuffs.BuffType values.
''' </summary>
Public Enum TypeFunction
    CHARACTERHP = BuffType.HEAL_HP
    CHARACTERMP = BuffType.HEAL_MP
    STRPRO = BuffType.defense
    STRDMG = BuffType.damage
    INTDMG = BuffType.magicDamage
    INTPRO = BuffType.magicDefense
    SPEED = BuffType.speedUp
    HEALPOISON = BuffType.removePoison
End Enum

Public Enum StatCap
    Strength = Stats.strength
    Intelligence = Stats.intelligence
End Enum

''' <summary>
''' Moral().Bool slots the item-use check reads (_MapMoralBool values).
''' </summary>
Public Enum MapFlags
    pk = _MapMoralBool._canPVP
    NoPVP = _MapMoralBool._canUseItem
End Enum

''' <summary>
''' Task orders the quest log colours (QuestTaskType values); EXP_STORED takes the next free order.
''' </summary>
Public Enum EnumObjective
    get_reach_LvL = QuestTaskType.level
    Reach_Event_Point = QuestTaskType.condition
    EXP_STORED = QuestTaskType.fill + 1
End Enum

''' <summary>
''' Item().MType, the item editor's list order: physical, magic, ranged.
''' </summary>
Public Enum MagicType
    Armes = 0
    Magie
    Gun
End Enum

''' <summary>
''' Item().Int(ItemInt.eqType) kinds of cosmetic items. 2, 4, 6, 10 and 11 are the preview kinds
''' DrawItemDesc draws; the others are numbered plainly.
''' </summary>
Public Enum CosmeticType
    Sidekick = 2
    card = 3
    Legacy = 5
    TitlesFrames = 6
    Bandeau = 7
End Enum

Public Enum BindTypeEnum
    BoE = 1
End Enum

''' <summary>
''' Quest().Item(n).Type; the quest editor writes 0.
''' </summary>
Public Enum Item_Types
    Item = 0
    Key
End Enum

Public Enum CursorType
    Calaveras = 1
End Enum

''' <summary>
''' Tex_UI numbers of the pictures the screens draw directly. No picture number was fixed for
''' them; these are the lowest numbers no other Tex_UI use takes.
''' </summary>
Public Enum UITexture
    PROFILE = 8
    ACHIEVEMENTS_BLOCKED = 9
    ACHIEVEMENTS_INFO = 11
    GUI_INVENTORY_SHOP_SMALL = 24
    Help_Image = 33
    miscUI3 = 35
    Icons = 37
    miscUI4 = 38
    miscUI11 = 40
    slot_item = 41
    holy_rain_bar = 42
    InventorySlot = 43
    ZoomChecked = 44
End Enum

''' <summary>
''' Tex_Bars number of the forge progress bar (the lowest number no other Tex_Bars use takes).
''' </summary>
Public Enum textureID
    forge_bar = 5
End Enum

''' <summary>
''' Tex_Misc sheets: Cards is sheet 22, the card sheet the quest screen cuts in 36 px frames; the
''' emoji sheet takes the next number after the Icons sheets.
''' </summary>
Public Enum MiscCache
    Cards = 22
    Emoji = 51
End Enum

''' <summary>
''' Button slots (GUIWindow(CONTENTGUIDE).button index) of the content guide: five headers, three
''' categories, the two scroll pairs and the help button.
''' </summary>
Public Enum GuideButtons
    GuideHeader0 = 1
    GuideHeader4 = 5
    GuideCategory0 = 6
    GuideCategory2 = 8
    UpContentGuide = 9
    DownContentGuide = 10
    UpContentGuideCategory = 11
    DownContentGuideCategory = 12
    ContentGuideHelp = 13
End Enum

''' <summary>
''' Button slots (GUIWindow(PINS).button index) of the pins window.
''' </summary>
Public Enum ButtonEnum
    pin_joinCall = 1
    pin_delete
    pin_backward
    pin_forward
End Enum

''' <summary>
''' Event window: Form is the whole window (all 50 button slots), RankingBtn its first slot.
''' </summary>
Public Enum EnumGuiWindowControl
    Form = 50
End Enum

Public Enum EnumGuiWindowButton
    RankingBtn = 1
End Enum

''' <summary>
''' Button code sent with Send_Button(PLAYERSTORE, ...): 0 closes and 4 opens a store.
''' </summary>
Public Enum GUIButton
    BTN_BUY = 1
End Enum

Public Enum WordWrap
    Enabled = 14
End Enum

Public Enum EnumText
    NORMALTEXT1 = 1
End Enum

''' <summary>
''' Rotation argument of RenderTexture; TopLeft is no rotation.
''' </summary>
Public Enum EAlignment
    TopLeft = 0
End Enum

End Module
