' Collects the client's shared limits, numeric type codes, interface layout offsets and file
' locations in one module so the rest of the program can refer to them by name. Most entries are
' Const values fixed at compile time. A few are Public fields that any code can reassign at run
' time: the map and screen sizes, GAME_PATH, MAX_PLAYERS, the tile speed, and the map and minimap
' minimums. The path constants start with a backslash so they can be appended to GAME_PATH. The
' code groups are plain consecutive numbers, so renumbering one changes the meaning of every value
' that has already been stored or compared against it.
Imports SlimDX.DirectInput

Module modConstants

#Region "Client Constants"
    ''' <summary>
    ''' MAX_MAPX and MAX_MAPY are Byte fields rather than constants, so they can be set at run time
    ''' but cannot describe a map wider or taller than 255 tiles.
    ''' </summary>
    Public MAX_MAPX As Byte
    Public MAX_MAPY As Byte
    ''' <summary>
    ''' HalfX, HalfY, ScreenX and ScreenY have no initializer, so each reads 0 until some code
    ''' assigns it.
    ''' </summary>
    Public HalfX As Integer
    Public HalfY As Integer
    Public ScreenX As Integer
    Public ScreenY As Integer

#End Region

#Region "Editor Constants"
    ''' <summary>
    ''' Action message display modes are numbered from 0, so a zero-filled message record defaults
    ''' to ACTIONMSG_STATIC.
    ''' </summary>
    Public Const ACTIONMSG_STATIC As Long = 0
    Public Const ACTIONMSG_SCROLL As Long = 1
    Public Const ACTIONMSG_SCREEN As Long = 2

    ''' <summary>
    ''' Holds only a file name with no folder, so any caller has to prefix a directory, for example
    ''' GAME_PATH &amp; SOUND_PATH, before opening it.
    ''' </summary>
    Public Const Sound_ButtonClick = "ui_3.wav"

    Public Const MAX_PLAYER_CHARACTERS As Byte = 3
    Public Const MAX_RESOURCE_REWARDS As Byte = 10

    ' Dialogue types
    Public Const DIALOGUE_TYPE_NONE As Byte = 0
    ''' <summary>
    ''' Dialogue codes run from 1 to 4, and DIALOGUE_TYPE_NONE above is 0, so a Byte that was never
    ''' set reads as no dialogue.
    ''' </summary>
    Public Const DIALOGUE_TYPE_TRADE As Byte = 1
    Public Const DIALOGUE_TYPE_FORGET As Byte = 2
    Public Const DIALOGUE_TYPE_PARTY As Byte = 3
    Public Const DIALOGUE_TYPE_BUDDY As Byte = 4

    ' Mask layers
    Public Const MASK_BELOW As Byte = 0
    ''' <summary>
    ''' The mask layers are numbered 0 to 2 in the order below, player, upper.
    ''' </summary>
    Public Const MASK_PLAYER As Byte = 1
    Public Const MASK_UPPER As Byte = 2

    Public Const Party_HPWidth As Long = 124

    ''' <summary>
    ''' MAX_ID and MAX_EMAIL hold the same numbers as MAX_USERNAME_LENGTH (12) and MAX_EMAIL_LENGTH
    ''' (50) further down, but they are separate constants, so changing one does not change the
    ''' other.
    ''' </summary>
    Public Const MAX_ID As Byte = 12
    Public Const MAX_PW As Byte = 18
    Public Const MAX_CPT As Byte = 6
    Public Const MAX_EMAIL As Byte = 50

    Public Const MAX_PLAYER_PROJECTILES As Byte = 5
    Public Const MAX_NPC_PROJECTILES As Byte = 5
    ''' <summary>
    ''' The overall projectile limit of 100 is a Long, while the per-player and per-NPC limits of 5
    ''' are Bytes.
    ''' </summary>
    Public Const MAX_PROJECTILES As Long = 100
    Public Const MAX_PLAYER_VARIABLE As Integer = 100
    Public Const MAX_LIGHTS As Byte = 35
    Public Const MaxPlayerRank As Byte = 10
    Public Const MaxPVPRank As Byte = 4
    Public Const MAX_MAPRANK As Byte = 4
    Public Const MAX_PLAYER_FRIENDS As Byte = 50
    Public Const MAX_PLAYER_MASTERCARD As Byte = 30
    Public Const MaxPlayerArrow As Byte = 3
    Public Const MaxPlayerSolar As Byte = 2
    Public Const MAX_ARROWS As Byte = 2
    Public Const MaxPlayerEmoji As Byte = 75
    Public Const MaxRestrictedWords As Byte = 100
    Public Const MaxPuzzles As Integer = 50
    Public Const MAX_PARTYQUEST As Integer = 10
    Public Const PUZZLE_MSIZE As Integer = 3
    Public Const MAX_NPC_SPELLS As Long = 10
    ''' <summary>
    ''' MAX_CRAFTING is 255 but typed Long, so unlike the Byte limits of 255 it could be raised
    ''' without changing its type.
    ''' </summary>
    Public Const MAX_CRAFTING As Long = 255
    Public Const MAX_CRAFTING_TASK As Long = 3
    Public Const MAX_GUI_BUTTONS As Byte = 50
    Public Const MAX_MAP_TOPO As Byte = 50
    Public Const MAX_MAP_TOPO_ITEMS As Long = 10
    Public Const MaxTaskMsg As Byte = 4
    Public Const MAX_LOGMSG As Byte = 8

    ' Colors
    Public Const ColorWhite As Long = 1
    ''' <summary>
    ''' Colour codes are small sequential indexes from 1 to 20, with no entry for 0.
    ''' </summary>
    Public Const ColorBlack As Long = 2
    Public Const ColorBrown As Long = 3
    Public Const ColorCalmBrown As Long = 4
    Public Const ColorYellow As Long = 5
    Public Const ColorGray As Long = 6
    Public Const ColorRed As Long = 7
    Public Const ColorOrange As Long = 8
    Public Const ColorPink As Long = 9
    Public Const ColorSky As Long = 10
    Public Const ColorLodo As Long = 11
    Public Const ColorIce As Long = 12
    Public Const ColorPurple As Long = 13
    Public Const ColorGrayOp As Long = 14
    Public Const ColorOrange2 As Long = 15
    Public Const ColorBrownOrange As Long = 16
    Public Const ColorStump As Long = 17
    Public Const ColorYellowGray As Long = 18
    Public Const ColorAtenuar As Long = 19
    Public Const ColorCalmBrown2 As Long = 20

    ' Attack types
    Public Const ATTACK_DAMAGE As Long = 1
    ''' <summary>
    ''' Attack types start at 1 and follow ATTACK_DAMAGE in order.
    ''' </summary>
    Public Const ATTACK_RANGE As Long = 2
    Public Const ATTACK_DOBLE As Long = 3

#End Region

    '----------------------------------------
    ' ///////////MODIFY CONSTANTS/////////////
    '----------------------------------------
#Region "Constants"
    ''' <summary>
    ''' This field is set once, from Application.StartupPath, when the module is first initialized.
    ''' That path has no trailing separator, which is why every path constant below begins with a
    ''' backslash.
    ''' </summary>
    Public GAME_PATH As String = Application.StartupPath

    ''' <summary>
    ''' PIC_X and PIC_Y hold the same 32 as SIZE_X and SIZE_Y, but they are independent constants.
    ''' </summary>
    Public Const PIC_X As Integer = 32

    Public Const PIC_Y As Integer = 32

    ' Sprites sizes
    Public Const SIZE_X As Integer = 32
    Public Const SIZE_Y As Integer = 32

    ''' <summary>
    ''' MAX_STACK fits in Integer, not Byte, because 2000 exceeds 255.
    ''' </summary>
    Public Const MAX_STACK As Integer = 2000
    Public Const MAX_SKULL As Integer = 5000
    Public Const MAX_PINS As Byte = 50
    Public Const MAX_PINPAGES As Integer = 2

    ' Cash shop constants
    Public Const CashShopTop As Integer = 106
    ''' <summary>
    ''' With CashShopColumns 2, each cash shop row holds two entries. The offsets are Bytes, so they
    ''' cannot exceed 255.
    ''' </summary>
    Public Const CashShopLeft As Integer = 34
    Public Const CashShopOffsetY As Byte = 86
    Public Const CashShopOffsetX As Byte = 196
    Public Const CashShopColumns As Byte = 2

    ' Inventory constants
    Public Const InvTop As Byte = 39
    ''' <summary>
    ''' If the 49 inventory slots (MAX_INV) are laid out row by row, InvColumns 7 gives exactly 7
    ''' full rows.
    ''' </summary>
    Public Const InvLeft As Byte = 13
    Public Const InvOffsetY As Byte = 4
    Public Const InvOffsetX As Byte = 4
    Public Const InvColumns As Byte = 7

    ''' <summary>
    ''' OGG_FORMAT and OGG_EXT further down both hold ".ogg". Changing one leaves the other as it
    ''' was.
    ''' </summary>
    Public Const OGG_FORMAT = ".ogg"
    Public Const ITEM_SPAWN_TIME As Long = 35000

    Public Const SpellTop As Byte = 40
    Public Const SpellLeft As Byte = 39
    Public Const SpellOffsetY As Byte = 4
    Public Const SpellOffsetX As Byte = 4
    ''' <summary>
    ''' If the 42 spell slots (MAX_PLAYER_SPELLS) are laid out by SpellColumns 6, they fill 7 full
    ''' rows.
    ''' </summary>
    Public Const SpellColumns As Byte = 6

    Public Const MaxButtons As Integer = 500

    ' Max values
    Public Const MAX_CLASSREQ As Byte = 6

    Public Const MaxQuestLogPlayers As Byte = 15
    Public Const MaxMapRegion As Byte = 70

    ' Items constants
    Public Const EqTop As Long = 95
    Public Const EqLeft As Long = 122
    Public Const EqOffsetX As Long = 4
    Public Const EqOffsetY As Long = 4
    ''' <summary>
    ''' The equipment layout values are Longs, while the inventory and spell layout values are
    ''' Bytes. Only EqColumns is a Byte.
    ''' </summary>
    Public Const EqColumns As Byte = 4

    ''' <summary>
    ''' 255 is Byte.MaxValue, so this and the other Byte limits of 255 cannot be raised without
    ''' widening their type.
    ''' </summary>
    Public Const MAX_SOUND As Byte = 255

    Public Const MAX_NUMBERS As Integer = 300
    Public Const MAX_FONT As Byte = 20
    ''' <summary>
    ''' MAX_INTEGER equals Short.MaxValue, not the 32-bit VB Integer maximum. MAX_LONG equals
    ''' Integer.MaxValue, not Long.MaxValue.
    ''' </summary>
    Public Const MAX_INTEGER As Integer = 32767
    Public Const MAX_LONG As Long = 2147483647

    Public Const MaxLangText As Integer = 1000
    Public Const MAX_LANGUAGE As Byte = 3

    Public Const MAX_TALK As Byte = 25

    ''' <summary>
    ''' The folder fragments are meant to be concatenated after GAME_PATH, and the file name or
    ''' extension constants below go after them, as in GAME_PATH &amp; MAP_PATH &amp; name &amp;
    ''' MAP_EXT.
    ''' </summary>
    Public Const SOUND_PATH As String = "\data Files\sound\"
    Public Const MUSIC_PATH As String = "\data Files\music\"
    Public Const FONT_NAME As String = "calibri.ttf"
    Public Const FONT_NAME_ENCHANTLAND As String = "Enchanted-Land.otf"

    Public Const FONT_SIZE As Byte = 13
    Public Const CHAT_FONT_SIZE As Byte = 14
    ''' <summary>
    ''' LOG_DEBUG is a bare file name intended to sit under LOG_PATH.
    ''' </summary>
    Public Const LOG_DEBUG As String = "debug.txt"
    Public Const LOG_PATH As String = "\Data Files\logs\"

    Public Const MAP_PATH As String = "\data files\maps\"
    Public Const MAP_EXT As String = ".map"
    Public Const LIGHT_EXT As String = ".lgs"
    Public Const GFX_PATH As String = "\data files\graphics\"
    Public Const FONT_PATH As String = "\data files\fonts\"
    Public Const GFX_EXT As String = ".png"
    Public Const WAV_EXT As String = ".wav"
    Public Const OGG_EXT As String = ".ogg"

    Public Const TRANSPARENT_BACKGROUND As Integer = 171

    ' Constantes de velocidad
    Public Const WalkSpeed As Double = 2.8
    ''' <summary>
    ''' WalkSpeed 2.8 stays below the MAX_WALK_SPEED ceiling of 3.2. Keep that order if either value
    ''' is changed.
    ''' </summary>
    Public Const MAX_WALK_SPEED As Double = 3.2
    Public Const GAME_NAME As String = "DarkStory Online"
    Public Const GAME_WEBSITE As String = "https://www.game-site.example"
    ''' <summary>
    ''' Unlike the other locations, the .pfx file and KeyCode.ini paths are fixed relative to the
    ''' startup folder rather than built from a shared folder constant.
    ''' </summary>
    Public Const DARKSTORY_PFX As String = "\vbdarkstory.pfx"
    Public Const KEY_PATH As String = "\data files\KeyCode.ini"
    Public Const STEAM_ID As String = "steam://rungameid/YOUR_STEAM_APP_ID"
    ''' <summary>
    ''' Stored as a Byte, so the launcher version number cannot go past 255.
    ''' </summary>
    Public Const LAUNCHER_VERSION As Byte = 2

    ''' <summary>
    ''' Despite its comment, MAX_PLAYERS is a field, not a Const. Any code can reassign it, and it
    ''' cannot be used where VB requires a constant expression.
    ''' </summary>
    Public MAX_PLAYERS As UShort = 250 'No modify
    Public Const MAX_EMOJIS As UShort = 255
    Public Const MAX_NPC As UShort = 500
    Public Const MAX_ANIMATION As UShort = 255
    ''' <summary>
    ''' Every Byte limit of 255 here sits at the top of its type's range.
    ''' </summary>
    Public Const MAX_SHOP As Byte = 255
    Public Const MAX_SPELL As Byte = 255
    Public Const MAX_RESOURCE As Byte = 100
    Public Const MAX_ACHIEVEMENT As UShort = 255
    Public Const MAX_PARTY As Byte = 100
    Public Const MAX_TRADE As Byte = 36
    Public Const MAX_MAPMORAL As Byte = 40
    Public Const MAX_FRAME As Long = 255
    Public Const MAX_CARDS As UShort = 255
    Public Const MAX_GUI As Long = 255
    Public Const MAX_CONDITION As UShort = 500
    ''' <summary>
    ''' MAX_CASHINV is a UShort because 400 is beyond the Byte range that MAX_INV uses.
    ''' </summary>
    Public Const MAX_INV As Byte = 49
    Public Const MAX_CASHINV As UShort = 400
    Public Const MAX_PLAYER_BUFF As Byte = 15
    Public Const MAX_PLAYER_HOTBAR As Byte = 63
    Public Const MAX_HOTBAR_SPELL As Byte = 16
    Public Const MAX_PLAYER_SPELLS As Byte = 42
    Public Const MAX_PLAYER_KEYS As Byte = 5
    Public Const MAX_PLAYER_COMBO As Byte = 18
    Public Const MAX_MAP_ITEMS As Byte = 255
    Public Const MAX_MAP_NPCS As Byte = 50
    Public Const MAX_BANK_SLOTS As Byte = 64
    ''' <summary>
    ''' The premium bank size of 296 needs UShort, while the ordinary bank uses a Byte limit of 64.
    ''' </summary>
    Public Const MAX_BANK_PREMIUM_SLOTS As UShort = 296
    Public Const MAX_PARTY_MEMBERS As Long = 4
    Public Const MAX_ACHIEVEMENT_LEVEL As Byte = 30
    Public Const MaxFavAwards As Byte = 6
    Public Const MaxWorld As Byte = 30

    ''' <summary>
    ''' NO and YES are Byte flags, so they compare directly with Byte fields without conversion.
    ''' </summary>
    Public Const NO As Byte = 0
    Public Const YES As Byte = 1

    Public Const ZERO As Byte = 0

    ''' <summary>
    ''' Mouse event codes start at 1, so 0 means no event.
    ''' </summary>
    Public Const HANDLE_MOUSE_DOWN As Byte = 1
    Public Const HANDLE_MOUSE_UP As Byte = 2
    Public Const HANDLE_MOUSE_DOBLECLICK As Byte = 3
    Public Const HANDLE_MOUSE_WHEEL As Byte = 4

    Public Const MAX_SELECTED_COMBO As Byte = 3

    Public Const MAX_MAP_ANIMATIONS As Byte = 25

    ''' <summary>
    ''' Bind types use 0 for none, matching an unset Byte.
    ''' </summary>
    Public Const BIND_TYPE_NONE As Byte = 0
    Public Const BIND_TYPE_CHARACTER As Byte = 1
    Public Const BIND_TYPE_EQUIPMENT As Byte = 2
    Public Const BIND_TYPE_ACCOUNT As Byte = 3

    ' Constants
    Public Const VOID_CONDITION As Byte = 1
    ''' <summary>
    ''' These codes start at 1, leaving 0 free for an unset entry.
    ''' </summary>
    Public Const VOID_FUNCTION As Byte = 2
    Public Const VOID_REPEAT As Byte = 3
    Public Const VOID_CHOICE As Byte = 4
    Public Const VOID_CONTINUE As Byte = 5
    Public Const VOID_TAG As Byte = 6
    Public Const VOID_PUZZLE As Byte = 7

    ' Sexes
    Public Const SEX_MALE As Byte = 0
    ''' <summary>
    ''' SEX_MALE is 0, so a zero-initialized record reads as male.
    ''' </summary>
    Public Const SEX_FEMALE As Byte = 1

    ' Maps
    Public Const MAX_MAPS As UShort = 300
    ' Tiles
    Public Const TILE_TYPE_WALKABLE As Byte = 0
    ''' <summary>
    ''' Tile types run without gaps from 0 to 22. Because walkable is 0, a new or zero-filled tile
    ''' is walkable by default.
    ''' </summary>
    Public Const TILE_TYPE_BLOCKED As Byte = 1
    Public Const TILE_TYPE_WARP As Byte = 2
    Public Const TILE_TYPE_ITEM As Byte = 3
    Public Const TILE_TYPE_NPCAVOID As Byte = 4
    Public Const TILE_TYPE_KEY As Byte = 5
    Public Const TILE_TYPE_KEYOPEN As Byte = 6
    Public Const TILE_TYPE_RESOURCE As Byte = 7
    Public Const TILE_TYPE_CONDITION As Byte = 8
    Public Const TILE_TYPE_NPCSPAWN As Byte = 9
    Public Const TILE_TYPE_SHOP As Byte = 10
    Public Const TILE_TYPE_BANK As Byte = 11
    Public Const TILE_TYPE_HEAL As Byte = 12
    Public Const TILE_TYPE_TRAP As Byte = 13
    Public Const TILE_TYPE_SLIDE As Byte = 14
    Public Const TILE_TYPE_ENVINROMENT As Byte = 15
    Public Const TILE_TYPE_LIGHT As Byte = 16
    Public Const TILE_TYPE_SOUND As Byte = 17
    Public Const TILE_TYPE_OBJECT As Byte = 18
    Public Const TILE_TYPE_RESTRICTION As Byte = 19

    Public Const TILE_TYPE_DIALOGUE As Byte = 20
    Public Const TILE_TYPE_OX As Byte = 21
    Public Const TILE_TYPE_PVPFREE As Byte = 22

    ' Topografico
    Public Const TOPO_TYPE_DRILL As Byte = 1
    ''' <summary>
    ''' Topography types start at 1, so 0 means no topography type.
    ''' </summary>
    Public Const TOPO_TYPE_WATER As Byte = 2
    Public Const TOPO_TYPE_COLOR As Byte = 3

    ''' <summary>
    ''' These length bounds are Bytes, so no bound can be set above 255 characters.
    ''' </summary>
    Public Const MIN_USERNAME_LENGTH As Byte = 4
    Public Const MAX_USERNAME_LENGTH As Byte = 12
    Public Const MIN_PASSWORD_LENGTH As Byte = 8
    Public Const MAX_PASSWORD_LENGTH As Byte = 20
    Public Const MAX_EMAIL_LENGTH As Byte = 50
    Public Const ITEM_TYPE_NONE As Byte = 0
    Public Const ITEM_TYPE_WEAPON As Byte = 1
    Public Const ITEM_TYPE_ARMOR As Byte = 2
    Public Const ITEM_TYPE_HELMET As Byte = 3
    Public Const ITEM_TYPE_LEGS As Byte = 4
    Public Const ITEM_TYPE_CAPE As Byte = 5
    Public Const ITEM_TYPE_GLOVE As Byte = 6
    Public Const ITEM_TYPE_RING As Byte = 7
    Public Const ITEM_TYPE_MASK As Byte = 8
    Public Const ITEM_TYPE_SHOULDER As Byte = 9
    Public Const ITEM_TYPE_EARRING As Byte = 10
    Public Const ITEM_TYPE_NECKLACE As Byte = 11
    Public Const ITEM_TYPE_STRINGUER As Byte = 12
    Public Const ITEM_TYPE_BELT As Byte = 13
    Public Const ITEM_TYPE_MOUNT As Byte = 14
    Public Const ITEM_TYPE_SHOES As Byte = 15
    Public Const ITEM_TYPE_SHIELD As Byte = 16
    Public Const ITEM_TYPE_CONSUME As Byte = 17
    Public Const ITEM_TYPE_KEY As Byte = 18
    Public Const ITEM_TYPE_SCRIPT As Byte = 19
    Public Const ITEM_TYPE_SPELL As Byte = 20
    Public Const ITEM_TYPE_RECIPE As Byte = 21
    Public Const ITEM_TYPE_ARROW As Byte = 22
    Public Const ITEM_TYPE_WARP As Byte = 23
    Public Const ITEM_TYPE_PVP As Byte = 24
    Public Const ITEM_TYPE_BUFF As Byte = 25
    Public Const ITEM_TYPE_BAIT As Byte = 26
    Public Const ITEM_TYPE_MASTER As Byte = 27
    Public Const ITEM_TYPE_SPECIAL As Byte = 28
    Public Const ITEM_TYPE_FORGE As Byte = 29
    Public Const ITEM_TYPE_INSECT As Byte = 30
    Public Const ITEM_TYPE_ARROWPACK As Byte = 31
    Public Const ITEM_TYPE_ENHANCEMENT As Byte = 32
    Public Const ITEM_TYPE_GIFTBOX As Byte = 33
    Public Const ITEM_TYPE_ARTIFACT As Byte = 34
    ''' <summary>
    ''' ITEM_TYPE_COUNT equals the highest item code (ARTIFACT, 34) and excludes NONE. It has to be
    ''' raised whenever a new item type is appended.
    ''' </summary>
    Public Const ITEM_TYPE_COUNT As Byte = 34
    ' Directions
    Public Const DIR_UP As Byte = 0
    ''' <summary>
    ''' Directions are numbered 0 to 3, so 0 means up by default.
    ''' </summary>
    Public Const DIR_DOWN As Byte = 1
    Public Const DIR_LEFT As Byte = 2
    Public Const DIR_RIGHT As Byte = 3
    ' Constant for player
    Public Const PLAYER_NORMAL As Byte = 0
    ''' <summary>
    ''' Access levels are ordered numbers, with PLAYER_ADMIN at 4, above PLAYER_MOD.
    ''' </summary>
    Public Const PLAYER_MOD As Byte = 1
    Public Const PLAYER_ADMIN As Byte = 4
    'Npcs Behaviour
    Public Const NPC_BEHAVIOUR_ATTACKONSIGHT As Byte = 0
    ''' <summary>
    ''' NPC behaviours start at 0, so an NPC with no behaviour set reads as attack on sight.
    ''' </summary>
    Public Const NPC_BEHAVIOUR_ATTACKWHENATTACKED As Byte = 1
    Public Const NPC_BEHAVIOUR_FRIENDLY As Byte = 2
    Public Const NPC_BEHAVIOUR_SHOPKEEPER As Byte = 3
    Public Const NPC_BEHAVIOUR_GUARD As Byte = 4
    Public Const NPC_BEHAVIOUR_FOLLOWER As Byte = 5
    Public Const NPC_BEHAVIOUR_SCRIPT As Byte = 6
    Public Const NPC_BEHAVIOUR_INSECT As Byte = 7
    ' Editors
    Public Const EDITOR_ITEM As Byte = 1
    ''' <summary>
    ''' Editor identifiers run without gaps from 1 to 36. A new editor should take the next free
    ''' number.
    ''' </summary>
    Public Const EDITOR_NPC As Byte = 2
    Public Const EDITOR_SPELL As Byte = 3
    Public Const EDITOR_SHOP As Byte = 4
    Public Const EDITOR_RESOURCE As Byte = 5
    Public Const EDITOR_ANIMATION As Byte = 6
    Public Const EDITOR_QUEST As Byte = 7
    Public Const EDITOR_PROJECTIL As Byte = 8
    Public Const EDITOR_MORAL As Byte = 9
    Public Const EDITOR_FRAMES As Byte = 10
    Public Const EDITOR_CARD As Byte = 11
    Public Const EDITOR_MAP As Byte = 12
    Public Const EDITOR_CRAFTING As Byte = 13
    Public Const EDITOR_MAPTOPO As Byte = 14
    Public Const EDITOR_GUI As Byte = 15
    Public Const EDITOR_CONDITION As Byte = 16
    Public Const EDITOR_QUESTTALK As Byte = 17
    Public Const EDITOR_LANGUAGE As Byte = 18
    Public Const EDITOR_MAPANIMATION As Byte = 19
    Public Const EDITOR_EVENT As Byte = 20
    Public Const EDITOR_PUZZLE As Byte = 21
    Public Const EDITOR_CLASS As Byte = 22
    Public Const EDITOR_LEVEL As Byte = 23
    Public Const EDITOR_TRAVEL As Byte = 24
    Public Const EDITOR_COMBO As Byte = 25
    Public Const EDITOR_ELEMENT As Byte = 26
    Public Const EDITOR_PARTYQUEST As Byte = 27
    Public Const EDITOR_AWARD As Byte = 28
    Public Const EDITOR_CASHSHOP As Byte = 29
    Public Const EDITOR_COUPON As Byte = 30
    Public Const EDITOR_FORGE As Byte = 31
    Public Const EDITOR_FONT As Byte = 32
    Public Const EDITOR_WORLD As Byte = 33
    Public Const EDITOR_DAILYCHECK As Byte = 34
    Public Const EDITOR_EMOTICONS As Byte = 35
    Public Const EDITOR_OXQUESTION As Byte = 36

    ' Moving constants
    Public Const TalkRange As Byte = 4
    ''' <summary>
    ''' MaxWalkSpeed is a Byte of 125, on a different scale from the Double MAX_WALK_SPEED above.
    ''' The two are not interchangeable.
    ''' </summary>
    Public Const MaxWalkSpeed As Byte = 125
    ''' <summary>
    ''' This is a mutable Double field, not a Const, so its value can change at run time.
    ''' </summary>
    Public MAX_VELOCIDADPORTILE As Double = 0.25 'FrameTime > 1 last Velocity
    ''' <summary>
    ''' MinMapX and MinMapY are also fields that can be reassigned, unlike the Const limits around
    ''' them.
    ''' </summary>
    Public MinMapX As Byte = 31
    Public MinMapY As Byte = 23

    ''' <summary>
    ''' The minimap width of 31 matches MinMapX, but its height of 25 differs from MinMapY's 23.
    ''' </summary>
    Public MAX_MINIMAPX As Byte = 31
    Public MAX_MINIMAPY As Byte = 25

    ' Text
    Public Const MAX_TEXT_CODE As Byte = 25

    ' WARNING: DO NOT MODIFY UNLESS YOU KNOW WHAT YOU ARE DOING!!!
    Public Const FishRodFrame As Byte = 13
    ''' <summary>
    ''' PickaxeFrame and HatchetFrame share frame 14. Changing one does not move the other.
    ''' </summary>
    Public Const PickaxeFrame As Byte = 14
    Public Const HatchetFrame As Byte = 14

#End Region


End Module
