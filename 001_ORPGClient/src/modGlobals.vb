' Keeps the client's shared state as public module fields that any form or module reads and writes
' directly. This state covers audio engines and players, UI and login toggles, trade offers, spell
' cooldowns, per-editor "changed" flags, bar widths, camera rectangles, timers and render targets.
' There are no accessors, so the only contract is the order in which other code sets and then
' reads a field. Most fields start at their type's default (False, 0 or Nothing). The few
' initializers, including the render textures at the end, run when the module is first touched, in
' the order they are written.
Imports SFML.Audio
Imports SFML.Graphics
Imports irrKlang

Module modGlobals

    Public Structure ElementRec
        Dim Name As String
    End Structure

    ''' <summary>
    ''' TileTexture has no bounds, so it is Nothing until code ReDims it, and indexing it before
    ''' then throws; Data in TilesetCacheRec below behaves the same way.
    ''' </summary>
    Public Structure TilesetTextureRec
        Dim TileTexture() As Texture
    End Structure

    Public Structure TilesetCacheRec
        Dim Data() As String
    End Structure

    ''' <summary>
    ''' Pairs an item number with a description; Pins(50) below holds 51 of these, indices 0 to 50.
    ''' </summary>
    Public Structure PinsRec
        Dim Item As UShort
        Dim Desc As String
    End Structure

    ''' <summary>
    ''' Text plus a Waiting flag; the single GameNotify field further down holds one such notice at
    ''' a time.
    ''' </summary>
    Public Structure GameNotifyRec
        Dim Text As String
        Dim Waiting As Boolean
    End Structure

    ''' <summary>
    ''' Item is an unsized array, so each PaperdollListRec needs its own ReDim before Item can be
    ''' indexed, while Body and Head are plain bytes beside it.
    ''' </summary>
    Public Structure PaperdollListRec
        Dim Item() As Byte
        Dim Body As Byte
        Dim Head As Byte
    End Structure
    ''' <summary>
    ''' CDTimer is a Long while SpellTime and Icon are Integers; SpellCD(42) keeps 43 of these,
    ''' indices 0 to 42.
    ''' </summary>
    Public Structure SpellCDRec
        Dim CDTimer As Long
        Dim SpellTime As Integer
        Dim Icon As Integer
    End Structure

    ''' <summary>
    ''' Two frame-rate caps as unsigned integers, 30 and 60.
    ''' </summary>
    Public Const FPS_LIMIT_0 As UInteger = 30, FPS_LIMIT_1 As UInteger = 60

    ''' <summary>
    ''' A VB array declaration gives the upper bound, not the count, so Sound(255) has 256 slots, 0
    ''' to 255, and every bound in this module follows that rule; each slot stays Nothing until a
    ''' Sound is assigned.
    ''' </summary>
    Public Sound(255) As Sound
    Public MapSound(50) As Sound
    Public MusicPlayer As ISound
    ''' <summary>
    ''' The two irrKlang engines are separate instances created when the module initializes, while
    ''' MusicPlayer starts as Nothing.
    ''' </summary>
    Public MySoundEngine As New ISoundEngine()
    Public MyMusicEngine As New ISoundEngine()
    Public Element(4) As ElementRec
    ''' <summary>
    ''' The interface starts with both UI toggles on and in windowed mode.
    ''' </summary>
    Public ToggleUI As Boolean = True
    Public ToggleMentorUI As Boolean = True
    Public FullScreen As Boolean = False
    ''' <summary>
    ''' ParallaxTimer starts at 25 rather than 0.
    ''' </summary>
    Public ParallaxTimer As Long = 25
    Public DirArrowX(4) As Byte
    Public DirArrowY(4) As Byte
    ''' <summary>
    ''' Each skull array has two Object slots, 0 and 1, so values of any type can be stored there.
    ''' </summary>
    Public tradeYourSkull(1) As Object
    ''' <summary>
    ''' The bound is MaxTrade itself, so each side of a trade has MaxTrade + 1 offer slots; the
    ''' extra parentheses do not change the size.
    ''' </summary>
    Public TradeYourOffer((modUI_Trade.MaxTrade)) As clsItem.InvItemRec
    Public tradeTheirSkull(1) As Object
    Public TradeTheirOffer((modUI_Trade.MaxTrade)) As clsItem.InvItemRec
    Public SpellCD(42) As SpellCDRec
    ''' <summary>
    ''' projectilMoveAnimation starts at 15, unlike projectilAnimation below, which starts at 0.
    ''' </summary>
    Public projectilMoveAnimation As Byte = 15
    Public Pins(50) As PinsRec
    ''' <summary>
    ''' Indexed by tmr and TimerType; TimerType.Count is past both.
    ''' </summary>
    Public Timer(TimerType.Count) As Long
    ''' <summary>
    ''' The animation editor and staff sound frame/timer arrays each have two entries, indices 0 and
    ''' 1.
    ''' </summary>
    Public AnimEditorFrame(1) As Long
    Public AnimEditorTimer(1) As Long
    Public StaffSoundFrame(1) As Long
    Public StaffSoundTimer(1) As Long
    Public CanGetPing As Boolean = True
    Public messageToShow As String
    Public Selected As Byte
    Public SaveSelected As Boolean
    ''' <summary>
    ''' Each *_Changed array keeps one flag per record index up to the bound written here, so
    ''' Item_Changed(2000) covers items 0 to 2000 and Puzzle_Changed(50) covers 0 to 50; an index
    ''' past the bound throws.
    ''' </summary>
    Public Item_Changed(2000) As Boolean
    Public Puzzle_Changed(50) As Boolean
    Public NPC_Changed(500) As Boolean
    Public Resource_Changed(500) As Boolean
    Public Animation_Changed(255) As Boolean
    Public Spell_Changed(255) As Boolean
    Public Shop_Changed(255) As Boolean
    Public Projectil_Changed(100) As Boolean
    Public Moral_Changed(40) As Boolean
    Public Frames_Changed(255) As Boolean
    Public Card_Changed(255) As Boolean
    Public Crafting_Changed(255) As Boolean
    Public MapTopo_Changed(50) As Boolean
    Public GUI_Changed(255) As Boolean
    Public Condition_Changed(500) As Boolean
    ''' <summary>
    ''' The profession bars use indices 0 to 5, the same six indices that the profession packet
    ''' handler loops over for PlayerProfession.
    ''' </summary>
    Public BarWidth_Profession(5) As Long
    Public BarWidth_Profession_Max(5) As Long
    ''' <summary>
    ''' Per-player bars are indexed 0 to MAX_PLAYERS, so an index equal to MAX_PLAYERS is still in
    ''' range.
    ''' </summary>
    Public BarWidth_PlayerHP_Max(MAX_PLAYERS) As Long
    Public BarWidth_PlayerHP(MAX_PLAYERS) As Long
    Public BarWidth_PlayerMP_Max(MAX_PLAYERS) As Long
    Public BarWidth_PlayerMP(MAX_PLAYERS) As Long
    Public PlayerWhisper As String
    Public updateMapAttributes As Boolean
    Public ServerTimer As Integer
    Public clientRegion As String
    Public LoadingMob As Integer
    Public breathingBool As Boolean
    Public breathingMove As Boolean
    Public time1 As Integer, time2 As Integer, time3 As Integer

#Region "Coupons"
    Public WaitingCoupon As Boolean
    Public UI_Coupon As Integer
    Public UI_CouponValue As Integer
#End Region

    Public UI_Background As Integer
    Public SelectedCashItem As Integer
    Public IsLocalHost As Boolean
    Public ServerGlobalVar As Integer
    Public MultiLootTimer As Byte
    Public TryReloadFont As Boolean
    ''' <summary>
    ''' TilesetsClr, MapResource, TempMapData, PaperdollOrder, CashPaperdollOrder, PaperdollList and
    ''' GameFont are declared without bounds, so they stay Nothing until some code ReDims or assigns
    ''' them.
    ''' </summary>
    Public TilesetsClr() As Color
    Public InTrade As Boolean
    Public lastButtonSound As Long
    Public shieldSound As Long

    Public MapResource() As MapResourceRec
    Public Resource_Index As Integer
    Public Resources_Init As Boolean

    Public DragComboSlot As Byte
    Public DragInvSlotNum As Integer
    Public InvX As Long
    Public InvY As Long
    Public EqX As Long
    Public EqY As Long
    Public tmpCurrencyStat As Stats
    Public tmpCurrencyItem As UShort
    Public tmpCurrencyEnhancement As UShort
    Public tmpCurrencyCash As Boolean
    Public InShop As UShort
    Public InBank As Boolean
    Public InCashShop As Boolean
    Public CurrencyMenu As Byte
    Public characterStatsTip As Byte
    Public characterHabTip As Byte
    Public MouseOverChat As Boolean
    Public MyIndex As UShort
    Public InventoryItemSelected As Integer
    Public SpellCasting As Boolean
    Public SpellBuffer As Long
    Public SpellBufferTimer As Long
    Public SpellBufferElement As Vector2
    Public mephusClockAnim As Byte
    Public projectilAnimation As Byte
    Public StunDuration As Long
    Public StopDuration As Boolean
    Public WhiteScreenBug As Boolean
    Public Const AnimColumns As Long = 5
    Public CanMoveNow As Boolean
    Public ClientVersion As Long
    Public PublicVersion As Integer
    Public Maintenance As Boolean
    ''' <summary>
    ''' The list is only declared here and stays Nothing until assigned; UIList further down is the
    ''' same.
    ''' </summary>
    Public GameCardSteam As List(Of clsGameCard)

#Region "Global"
    ''' <summary>
    ''' GameWindow and the editor RenderWindow fields below start as Nothing and must be assigned
    ''' before use.
    ''' </summary>
    Public GameWindow As RenderWindow
    Public GlobalX As Integer
    Public GlobalY As Integer
    Public GlobalX_Map As Long
    Public GlobalY_Map As Long
    Public curCursor As GCursor
    Public DefAnimTimer As Long
    Public chatShowLine As String
    Public sDialogue As String
    Public CanPutID As Boolean
    Public CanPutPW As Boolean
    Public CanPutCR As Boolean
    Public idOn As Boolean
    Public AccountName As String
    ''' <summary>
    ''' signinCooldownTime is a Byte, so it cannot go above 255.
    ''' </summary>
    Public signinCooldownTime As Byte
    Public idDialogue As String
    Public passCorrect As String
    Public menuShowLine As String
    Public registerSelBox As Integer
    Public accountSelBox As Integer
    Public getuserSelBox As Byte
    Public restartpwSelBox As Byte
    Public CanPutReg As Boolean
    Public CanPutAccount As Boolean
    Public CanPutDelChar As Boolean
    Public CanPutGetUser As Boolean
    Public CanPutResetPW As Boolean
    Public Captcha As String
    Public IsDelChar As Boolean
    Public ReloadingTiles As Boolean
    Public loadingTextures As Integer
    Public fadeOut As Boolean
    Public ndrillAnim As Boolean

#Region "InGame"
    Public InGame As Boolean
    Public isLogging As Boolean
    Public MapDatas As Boolean
    Public ReceivePlayerData As Boolean

#Region "Events"
    Public SelectAttribute As String
#End Region

    ''' <summary>
    ''' Both high-index counters are Bytes, so they cannot go above 255.
    ''' </summary>
    Public MapItems_HighIndex As Byte
    Public MapNpc_HighIndex As Byte
    Public CastNow As Boolean
    Public SpellToCast As Long

#Region "Movement"
    Public DirUp As Boolean
    Public DirDown As Boolean
    Public DirLeft As Boolean
    Public DirRight As Boolean
    Public SecDirUp As Boolean
    Public SecDirDown As Boolean
    Public SecDirLeft As Boolean
    Public SecDirRight As Boolean
    Public ShiftDown As Boolean
    Public Down As Boolean
#End Region

    Public MapAnim As Byte
    Public LightRadiant As Boolean
    Public GettingMap As Boolean
    Public MapLoadStatus As String
    Public DrawingGame As Boolean

    Public CantInput As Boolean
    Public WaitForMap As Boolean


    Public FixOffset As Byte
    Public walkDelta As Long
    Public TilePerSpeed As Integer
    Public elapsedTime As Long
    Public GameFPS As Integer
    Public RequireToAdjustHotkeys As Boolean
    Public FPSVal As Long

#Region "ExpPerMinute"
    Public ExpPerMinute As Integer
    Public ExpPerMinuteActive As Boolean
    Public ExpPerMinuteTimer As Byte
#End Region

    Public vbQuote As String
    Public CursorAnim As Byte
    Public CurX As Integer
    Public CurY As Integer
    Public InvestigationInvSlot As Byte
#End Region

#Region "Editor"
    Public Editor As Byte
    Public EditorIndex As Integer
    Public mouseClicked As Boolean
    Public MapEditorData As MapEditorDataRec
    Public InMapEditor As Boolean
    Public EditorTileX As Long
    Public EditorTileY As Long
    Public EditorTileWidth As Long
    Public EditorTileHeight As Long
    Public EditorLightPos As String
    Public EditorTileSelStart As Point
    Public EditorTileSelEnd As Point
    Public EditorTopoReward As Long
    Public EditorWaterType As Byte
    Public EditorColorType As Byte
    Public Editor_ConditionIcon As RenderWindow
    Public EditorMap_Item As RenderWindow
    Public EditorQuestTalk_Face As RenderWindow
    Public EditorItem_Paperdoll As RenderWindow
    Public EditorProjectil_Projectil As RenderWindow
    Public EditorPuzzle_Box As RenderWindow
    Public EditorQuest_Box As RenderWindow
    Public EditorLight_Box As RenderWindow
    Public Editor_ItemSprite As RenderWindow
    Public EditorNPC_Sprite As RenderWindow
    Public EditorNPC_Item As RenderWindow
    Public EditorNPC_DeathAnimation As RenderWindow
    Public EditorResource_Resource As RenderWindow
    Public EditorResource_ExResource As RenderWindow
    Public EditorSpell_Icon As RenderWindow
    Public EditorAnimation_Anim1 As RenderWindow
    Public EditorAnimation_Anim2 As RenderWindow
    Public EditorFrames_Frames As RenderWindow
    Public EditorGUI_GUI As RenderWindow
    Public EditorMap_Screen As RenderWindow
    Public EditorMap_Atributes As RenderWindow
#End Region

    Public Max_Classes As Byte
    ''' <summary>
    ''' Camera and MiniMapCamera are Rectangles, while TileView and MiniMapView use newRECT, which
    ''' gives one pair for the main view and one for the minimap.
    ''' </summary>
    Public Camera As Rectangle
    Public TileView As newRECT
    Public MiniMapCamera As Rectangle
    Public MiniMapView As newRECT
    Public PingStart As Long
    Public PingEnd As Long
    Public Ping As Long
    Public NumberMsgIndex As Integer
    Public FontMsgIndex As Long
    Public AnimationIndex As Integer
    Public ServerTime As String
    Public GameSeconds As Integer
    Public GameHour As Integer
    Public PlayerComboCount As Byte
    Public PlayerComboTimer As Integer
    Public PlayerComboSelect As Byte
    Public TempMapData() As Byte
    Public maxChoiceLine As Byte
    Public OnChat As Boolean
    Public CanWrite As Boolean
    Public ConditionSelectedLine As Integer
    Public Player_HighIndex As UShort
    Public MyTarget As UShort
    Public MyTargetSelected As UShort
    Public MyTargetType As Byte
    Public TimeToStart As Long
    Public TimerFunction As Long
    Public Targettmr As Long
    Public Curtarget As Long
    Public IsPickingAuction As Boolean
    Public BarWidth_GuiDrill_Max As Long
    Public BarWidth_GuiDrill As Long
    Public BarWidth_GuiHP As Long
    Public BarWidth_GuiHP_Max As Long
    Public BarWidth_GuiMP_Max As Long
    Public BarWidth_GuiMP As Long
    Public BarWidth_GuiEXP_Max As Long
    Public BarWidth_GuiEXP As Long
    Public BarWidth_GuiSolar0 As Long
    Public BarWidth_GuiSolar0_Max As Long
    Public BarWidth_GuiSolar1 As Long
    Public BarWidth_GuiSolar1_Max As Long
    Public SelectedChar As Byte
    Public caminar As Boolean
    Public MenuGUIs As Byte
    Public es As Keys
    Public BarWidth_Drill_Max As Long
    Public BarWidth_Drill As Long
    Public fogOffsetX As Long
    Public fogOffsetY As Long
    Public CurrentFog As Long
    Public CurrentFogSpeed As Long
    Public CurrentFogOpacity As Long
    Public CurrentParallax As Long
    Public CurrentParallaxType As Long
    Public CurrentNightAlpha As Long
    ''' <summary>
    ''' CacheNightAlpha is a Byte (0 to 255), while CurrentNightAlpha above it is a Long.
    ''' </summary>
    Public CacheNightAlpha As Byte
    Public TNL As ULong
    Public PingToDraw As String
    Public QuestAcceptTag As String
    Public QuestAcceptState As Byte
    Public QuestAcceptVisible As Boolean
    Public QuestNumDialog As Long
    Public QuestName As String
    Public QuestTextDialog As String
    Public QuestWriteDialog As Boolean
    Public QuestTextCharacter As Long
    Public QuestSelectedIndex As Long
    Public oldMusic As String
    Public OldAmbience As String
    Public pickupX As Long
    Public pickupY As Long
    Public ParallaxX2 As Long
    Public ParallaxY2 As Long
    Public CopyCondition As Integer
    Public DayTime As Boolean
    Public ServerTimezone As Date
    Public NightAgain As Boolean
    Public NightAmount As Long
    Public dialogueIndex As Long
    Public Dialogue_TextCaption As String
    Public MiniMapOn As Boolean
    Public ChatCooldown As Long
    Public UnicodeText As String
    Public CharSelecTimer As Long
    Public AtenuarType As Long
    Public MontoAtenuar As Long
    Public LogoTime As Integer
    Public LogoAlpha As Integer
    Public charDialogue As String
    Public delCharDialog As String
    Public ScreenWidth As Integer
    Public ScreenHeight As Integer
    Public StepMiles As Integer
    Public StepTiles As Integer
    Public ProjectilLaunch As Boolean
    Public StepCount As Long
    Public MapAnimRoute As Long
    Public MapAnimLoop As Long
    Public PaperdollOrder() As Long
    Public CashPaperdollOrder() As Integer
    Public PaperdollList() As PaperdollListRec

    Public MapEditorSound As String
    Public GameNotify As GameNotifyRec
    Public RenderMapAnimation As Boolean
    Public IsAdjustingJoystick As Boolean
    Public IsAdjustingKey As Boolean
    Public TempKey As Byte
    Public TaskMsgIndex As Byte
    Public LogMsg_HighIndex As Long
    Public ActionMsgIndex As Integer
    Public RightLog_HighIndex As Integer
    Public ServerStatus As String
    Public ArrowSelect As Long
    Public ChangeSolar As Boolean
    Public inGUI As Boolean
    Public banditSelect As Byte
    Public cadenaBoolean As Boolean
    Public LoadingStrings As String

    Public playerRival As Long
    Public ImRival As Boolean
    Public canPVP As Boolean
    Public drillDepth As Byte
    Public canDrill As Boolean

#Region "Currency"
    Public textCurrency As String
    Public canPutCurrency As Boolean
#End Region

#Region "Code"
    Public CanPutCode As Boolean
    Public textCode As String
#End Region

    Public UIList As List(Of Integer)
    Public GUI_Index As Long
    Public CurGUI As Long
    ''' <summary>
    ''' Cur has no As clause, so its type is Object.
    ''' </summary>
    Public Cur
    Public showEarthQuake As Byte
    Public criticalType As Long
    Public criticalTarget As Integer
    Public criticalX As Integer
    Public criticalY As Integer
    Public QuakeX As Integer
    Public QuakeY As Integer
    Public Timer1 As Long
    Public Timer2 As Long
    Public GameFont() As Font
    Public resulttest3 As Long
    Public resulttest4 As Long
    Public ParallaxX As Long
    Public ParallaxY As Long
    Public ParallaxChange As Boolean
    Public ParallaxStop As Long
    Public ParallaxEarthSprite As Long
    Public ParallaxEarthX As Long
    Public ParallaxEarthY As Long
    Public ParallaxEarthinUse As Boolean
    Public musicFadeIn As Boolean
    Public musicFadeOut As Boolean
    Public newMusic As String
    Public lastMusic As String
    Public musicVolumen As Long
    Public GUIWindowIndex As Long
    Public QuestTalkDialog As Integer
    Public loadMainGame As Boolean
    Public tmrEnvinromentIndex As Long
    Public pointCount As String
    Public getDrillOn As Boolean

    'For the sake of everybody's sanity, place the control names here :\
    Public TempBitmap As Bitmap
    Public TempTileBitmap As Bitmap
    Public TempBitmap1 As Bitmap

    Public EquipmentWindow As RenderWindow
#End Region

    Public soundVolume As Byte
    Public strSpell As String
    Public strKeys As String

    ''' <summary>
    ''' gameLoad starts False, and GameZoom and ScreenZoom both start at 1, so no scaling applies
    ''' until code changes them.
    ''' </summary>
    Public gameLoad As Boolean = False
    Public GameZoom As Byte = 1
    Public ScreenZoom As Single = 1

    ''' <summary>
    ''' This initializer reads the size of the main game form's picscreen when the module is first
    ''' used. Referring to My.Forms.frmMainGame creates that form's default instance if none exists
    ''' yet, so the first touch of any field here can construct the form. The texture keeps the size
    ''' picscreen had at that moment.
    ''' </summary>
    Public MinimapGFX As RenderTexture = New RenderTexture(My.Forms.frmMainGame.picscreen.Width, My.Forms.frmMainGame.picscreen.Height)
    ''' <summary>
    ''' 1920 / 1.5 is 1280, so the night texture is 1280 by 1280 whatever the screen size.
    ''' </summary>
    Public NightGfx As RenderTexture = New RenderTexture(1920 / 1.5, 1920 / 1.5)
    ''' <summary>
    ''' NightSprite reads NightGfx.Texture, so it must stay below NightGfx, because module fields
    ''' initialize in written order and a reversed order would read NightGfx while it is still
    ''' Nothing.
    ''' </summary>
    Public NightSprite As Sprite = New Sprite(NightGfx.Texture)


End Module
