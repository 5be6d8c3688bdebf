''' <summary>
''' Index and kind enums used by the editors. Where another enum or constant set already numbers
''' the same slots, the members here are written in terms of it so the two cannot drift apart.
''' </summary>
Partial Module modEnumerations

''' <summary>
''' Kind of a condition line (ActionRec.Void). The order is the order of the cmbVoid items in
''' frmEditor_Condition, which the editor stores as the line's Void.
''' </summary>
Public Enum ActionType
    None = 0
    Condition
    Action
    Repeat
    Choice
    [Continue]
    Tag
End Enum

''' <summary>
''' ActionRec.ActionType: the cmbAction row chosen for the line. The three line kinds list their own
''' rows, so conditions, actions and tags each count from 0 and share values. Conditions follow the
''' ActionType.Condition list of frmEditor_Condition, actions its ActionType.Action list, tags its
''' ActionType.Tag list. isFreeInvSlot and isFreeCashInvSlot are the one row IsFreeSlot; its first
''' parameter (ConditionParam_Item) tells the inventories apart.
''' </summary>
Public Enum Condition_Action
    GetPlayerEquipment = 0
    GetPlayerClass = 1
    GetPlayerItem = 2
    GetPlayerItemValue = 3
    GetPlayerLevel = 4
    GetPlayerPVP = 5
    GetPlayerQuest = 6
    GetTravel = 7
    GetPlayerMap = 8
    GetRandomNumber = 9
    GetPlayerRecipe = 10
    GetPlayerRace = 11
    GetDay = 12
    GetPlayerPos = 13
    GetPlayerSex = 14
    GetPlayerQuestTask = 15
    GetPuzzleStatus = 16
    GetPlayerPartyLeader = 17
    CanNextPartyQuestStage = 18
    GetPartyQuestRandom = 19
    GetPartyQuestTrack = 20
    GetPlayerGhost = 21
    GetMapNpcAlive = 22
    GetScriptBoolean = 23
    GetServerVariable = 24
    GetPlayerLanguage = 25
    GetPlayerCard = 26
    GetPlayerTemp = 27
    GetMapPlayers = 28
    isFreeInvSlot = 29
    isFreeCashInvSlot = 29
    KeyRequirement = 30

    Msg = 0
    GiveVitals = 1
    Give_Del_Item = 2
    Give_Del_Skill = 3
    OpenShop = 4
    PlaySound = 5
    SetTimer = 6
    SetVariable = 7
    PlayerWarp = 8
    Give_TakeQuest = 9
    SetConditionSprite = 10
    ShowBubble = 11
    GiveRecipe = 12
    ShowAnimation = 13
    ResetPuzzle = 14
    SpawnMob = 15
    Slide = 16
    Join_PQ = 17
    Party_Quest_Warp = 18
    NextPQStage = 19
    Leader_Warp = 20
    TutorialMsg = 21
    AddElement = 22
    ExchangeItem = 23
    ShowDialogue = 24
    SetGlobalVar = 25
    OpenBank = 26
    CheckQuest = 27
    ChangeBackground = 28
    OpenInterface = 29
    FestivalBoss = 30
    GiveCard = 31
    MasterSkill = 32
    GiveRandomItem = 33
    MoleHP = 34
    GivePin = 35
    GiveAchievement = 36
    StartTimer = 37
    EndTimer = 38
    SetPlayerTemp = 39

    Comment = 0
    Requirement = 1
    Restriction = 2
End Enum

''' <summary>
''' Parameter types of a condition line, in the order of the cmbVarType items (NONE, INT, STR, BOL,
''' VEC, CON).
''' </summary>
Public Enum Condition_VarType
    Nothing_ = 0
    GetNumber
    GetString
    GetBoolean
    GetVector
    Constant
End Enum

''' <summary>
''' Rows of frmEditor_Condition.chkCondition.
''' </summary>
Public Enum ConditionList
    ShowName = 0
    OnJoin
End Enum

''' <summary>
''' First parameter of an IsFreeSlot condition: which inventory is counted.
''' </summary>
Public Enum ConditionParam_Item
    Normal = 0
    Cash
End Enum

''' <summary>
''' First argument of GetVarConsName; 1 names quest states.
''' </summary>
Public Enum QuestManager
    ToGreatQuest = 1
End Enum

''' <summary>
''' Map tile attribute (TileRec.Type). The map editor's attribute list and DrawAttribute use the
''' TILE_TYPE_ numbering; names that no constant holds are numbered after Tile_Type.SafeStep.
''' </summary>
Public Enum TileType
    None = TILE_TYPE_WALKABLE
    Walkable = TILE_TYPE_WALKABLE
    Blocked = TILE_TYPE_BLOCKED
    Block = TILE_TYPE_BLOCKED
    Warp = TILE_TYPE_WARP
    Item = TILE_TYPE_ITEM
    MapItem = TILE_TYPE_ITEM
    ItemSpawn = TILE_TYPE_ITEM
    NPCAvoid = TILE_TYPE_NPCAVOID
    Key = TILE_TYPE_KEY
    KeyOpen = TILE_TYPE_KEYOPEN
    Resource = TILE_TYPE_RESOURCE
    ResourceTile = TILE_TYPE_RESOURCE
    Condition = TILE_TYPE_CONDITION
    Door = TILE_TYPE_CONDITION
    NPCSpawn = TILE_TYPE_NPCSPAWN
    NPC_Spawn = TILE_TYPE_NPCSPAWN
    Shop = TILE_TYPE_SHOP
    ShopNPC = TILE_TYPE_SHOP
    Bank = TILE_TYPE_BANK
    Heal = TILE_TYPE_HEAL
    Trap = TILE_TYPE_TRAP
    Slide = TILE_TYPE_SLIDE
    Environment = TILE_TYPE_ENVINROMENT
    Board = TILE_TYPE_ENVINROMENT
    Light = TILE_TYPE_LIGHT
    Sound = TILE_TYPE_SOUND
    Scripted = TILE_TYPE_SOUND
    Effect = TILE_TYPE_OBJECT
    Restrict = TILE_TYPE_RESTRICTION
    ClientWarp = TILE_TYPE_RESTRICTION
    Bound = TILE_TYPE_RESTRICTION
    Dialogue = TILE_TYPE_DIALOGUE
    Script = TILE_TYPE_DIALOGUE
    CMD = TILE_TYPE_DIALOGUE
    OX = TILE_TYPE_OX
    Synced = TILE_TYPE_OX
    PvPFree = TILE_TYPE_PVPFREE
    Pvp = TILE_TYPE_PVPFREE
    Arena = TILE_TYPE_PVPFREE
    Craft = Tile_Type.SafeStep + 1
    [Event]
    clothing
    Waypoint
    Platform
    Crystal
End Enum

''' <summary>
''' Map topography kinds beyond the TOPO_TYPE_ constants (1 to 3).
''' </summary>
Public Enum TopoType
    Portal = 4
    Stairs
    Ladder
    SpecialDeco
End Enum

''' <summary>
''' Item().Int slots under the names the game screens use; the slots are those of MyItemInt.
''' </summary>
Public Enum ItemInt
    crit = MyItemInt.Critical
    DirNum = MyItemInt.Critical
    Sex = MyItemInt.SexReq
    ConsumableMode = MyItemInt.Buff
    FoodType = MyItemInt.Buff
    NpcCard = MyItemInt.Npc
    eqType = MyItemInt.Special
    Type = MyItemInt.Special
    ConsTime = MyItemInt.buffDuration
    FoodTime = MyItemInt.buffDuration
    Value9 = MyItemInt.buffInterval
    honor = MyItemInt.HonorReq
    hprevisor = MyItemInt.HPRegen
    mprevigor = MyItemInt.MPRegen
    Upgradable = MyItemInt.Enhancement
    RuneSlots = MyItemInt.Enhancement
    Animation = MyItemInt.Texture
    rewardpoint = MyItemInt.luck
    expPoint = MyItemInt.exp_lost
End Enum

''' <summary>
''' Npc().Int slots under the names the editors use; the slots are those of MyNpcInt.
''' </summary>
Public Enum NpcInt
    Sprite = MyNpcInt.Sprite
    SpawnSeconds = MyNpcInt._spawnsecs
    SpawnTime = MyNpcInt._spawnsecs
    Damage = MyNpcInt.damage
    Level = MyNpcInt._level
    Animation = MyNpcInt._animation
    Sound = MyNpcInt._animation
    DeathAnimation = MyNpcInt._dieanim
    HP = MyNpcInt._hp
    MaxHP = MyNpcInt._hp
    Exp = MyNpcInt._exp
    Magic = MyNpcInt.Magic
    Speed = MyNpcInt._movespeed
    MoveSpeed = MyNpcInt._movespeed
    Conditions = MyNpcInt._condition
    QuestNum = MyNpcInt._condition
    Pathfinding = MyNpcInt.Pathfinding
    HitPerDamage = MyNpcInt.Calaveras
    Defense = MyNpcInt.Defense
    MoveEffect = MyNpcInt.tile_Effect
    Achievements = MyNpcInt.Achievement
    MDEF = MyNpcInt.MagicDefense
    SpawnWhenDeath = MyNpcInt.SpawnAtDeath
    SwitchVariable = MyNpcInt.SwitchVariable
    LocationVariable = MyNpcInt.LocationMap
    Zoom = MyNpcInt.zoom
    Type = MyNpcInt.type
    ProjectilNum = MyNpcInt.projectile
End Enum

''' <summary>
''' Npc().Bool slots under the names the game screens use; the slots are those of _NpcBool. IsPet
''' takes slot 0, which _NpcBool leaves unnamed.
''' </summary>
Public Enum NpcBool
    IsPet = 0
    Boss = _NpcBool.boss
    Guard = _NpcBool._static
    Inmortal = _NpcBool._inmortal
    Hide = _NpcBool.hideName
    Trade = _NpcBool.Shop
End Enum

''' <summary>
''' Quest task kinds (TaskRec.order) under the names the editors use; the values are those of
''' QuestTaskType.
''' </summary>
Public Enum TaskType
    Talk = QuestTaskType.mobHunt
    Deceased = QuestTaskType.mobHunt
    KILLNPC = QuestTaskType.mobHunt
    Give_Item = QuestTaskType.gather
    Make = QuestTaskType.gather
    GetItem = QuestTaskType.gather
    Speak = QuestTaskType.talk
    TALKTO = QuestTaskType.talk
    Goto_Map = QuestTaskType.reach
    Refine = QuestTaskType.gatherTo
    KillItem = QuestTaskType.gatherTo
    Kill = QuestTaskType.kill
    Harvest = QuestTaskType.resource
    Buy = QuestTaskType.gett
    Sell = QuestTaskType.buy
    Use_Item = QuestTaskType.buy
    Gather = QuestTaskType.walk
    Level = QuestTaskType.level
    Craft = QuestTaskType.craft
    Spell_Use = QuestTaskType.spell
    GETSPELL = QuestTaskType.spell
    Party_Quest = QuestTaskType.ptyQuest
    Collect = QuestTaskType.digging
    Earth_Quake = QuestTaskType.ptyLevel
    Enchant = QuestTaskType.mobCard
    READINGITEM = QuestTaskType.use
    Condition = QuestTaskType.condition
    Map_Kill = QuestTaskType.mobCatch
    HealHP = QuestTaskType.investigate
    Travel = QuestTaskType.forge
    GoTo_SafeZone = QuestTaskType.mannequin
End Enum

''' <summary>
''' Slots of the global Timer() array used by DefineTimer and the editor previews. Sprite is the
''' frame-editor slot (tmr.Frame); the others follow the slots of tmr. MoleHP is also the timer
''' number a MoleHP condition action names.
''' </summary>
Public Enum TimerType
    Sprite = tmr.Frame
    Frame = tmr.TimerCount
    Anim1
    Anim2
    Anim3
    FPS
    Projectile
    PlayerMove
    KeyTimer
    OutputMsg
    Music
    LogOutTime
    Sweetalert
    MoleHP
    Count
End Enum

''' <summary>
''' Button texture passes of initButtons; the value indexes the "", "_h", "_c" file suffixes.
''' </summary>
Public Enum TextureButtonType
    [default] = 0
    hovering
    current
End Enum

''' <summary>
''' AnimationRec.layer slots (the array is sized 0 to 1).
''' </summary>
Public Enum Layers
    layer1 = 0
    layer2
End Enum

''' <summary>
''' Tab pages of frmMap.tabLayers.
''' </summary>
Public Enum MapLayer
    Terrain = 0
    Attributes
    Directions
End Enum

''' <summary>
''' Vital numbers of condition actions and NPC vital packets; HP and MP are those of Vitals.
''' </summary>
Public Enum VitalType
    HP = Vitals.HP
    MP = Vitals.MP
    EXP
    Count
End Enum

''' <summary>
''' Column of an item icon sheet that ResizeIcon keeps: the first frame.
''' </summary>
Public Enum AnimatedTypes
    Item = 0
End Enum

''' <summary>
''' Tex_UI numbers of the quest editor's icon sheets. No image number was fixed for them; these are
''' the lowest numbers no other Tex_UI use takes.
''' </summary>
Public Enum FileUI
    Item = 3
    Nvl = 6
End Enum

''' <summary>
''' Tex_UI number of the GUI editor's stretched background (the lowest number no other use takes).
''' </summary>
Public Enum GUIWindowProperty
    Stretch = 1
End Enum

''' <summary>
''' FontData number of the main font, the default of AlignCenter and DrawFonte.
''' </summary>
Public Enum FontsProperty
    MainFont = 1
End Enum

End Module
