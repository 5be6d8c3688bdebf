' Starts, resets and shuts down the game client, and holds the shared helpers its screens call.
' InitClient runs startup in a fixed order and reports each stage through SetStatus. It sizes the
' global arrays in InitRedim before the Clear and Load steps, and it ends by entering GameLoop;
' DestroyGame tears the client down. MenuState drives the login and character screens, checks the
' server connection before each request and falls back to BackToMenu, while PlayerLogOut returns
' to the menu by recreating the per-session arrays. The rest covers login validation, per-window
' button visibility, window stacking, and string, color and hex conversions, all working on
' module-level globals shared with the rest of the client.
Imports System.Net.Sockets
Imports System.Globalization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Text.RegularExpressions
Module modGeneral
    Public playerWarp As Boolean
    ''' <summary>
    ''' InitRedim uses this as the inclusive upper bound for AnimInstance, Number and MapAnimation,
    ''' so each of those arrays has 301 entries, indexes 0 to 300.
    ''' </summary>
    Public Const MAX_ANIMINSTANCE As Integer = 300

#Region "Globals"


#Region "ClearSystem"
    ''' <summary>
    ''' Set to True only near the end of InitClient, after UI, world, graphics and paperdoll offsets
    ''' are loaded. Every earlier Exit Sub, and any exception thrown before that point, leaves it
    ''' False.
    ''' </summary>
    Public Started As Boolean
    ''' <summary>
    ''' Runs startup in this order: option and packet setup, language and version files, UI layout,
    ''' resolution choice, content files, GUI, fonts, world, the optional Steam API, graphics, draw
    ''' orders, and finally GameLoop. The order carries dependencies. Global arrays are sized before
    ''' Clear_Objects touches them, Load_GameOptions fills Options before the resolution check reads
    ''' it, and File_LoadUI runs before InitialiseGUI. Any exception is handed to GetExceptionInfo
    ''' and the sub ends.
    ''' </summary>
    Public Sub InitClient()
        Dim HasSteamRun As Boolean
        Dim otherFileName As Boolean
        Try
            time1 = 195
            time2 = 150
            time3 = 180

            Dim ErrorMessage As String = ""

            ' These are process-wide ServicePointManager settings, so later HTTPS requests through
            ' .NET's WebRequest-based classes use TLS 1.2 and send the Expect: 100-continue
            ' header.
            System.Net.ServicePointManager.Expect100Continue = True
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            SetStatus("Preparing Client")
            File_ClientData(False)

            ' The rand(0, 4) result indexes a five-element literal array, so LoadingMob is one of
            ' the five listed ids. Widening that range without adding ids would index past the
            ' array.
            LoadingMob = (New Integer() {26, 85, 77, 149, 150})(CInt(rand(0, 4)))

            SetStatus("Cleaning Data")
            ' The global arrays are sized here, before Clear_Objects and the loaders below index
            ' them.
            InitRedim()

            Clear_Objects()
            InitColors()

            SetStatus("Loading Game Options")
            Load_GameOptions()

            SetStatus("Loading Packets")
            InitMessages() ' Initialize the message handler

            ' Takes the region from the user's regional settings through RegionInfo, not from the
            ' network.
            clientRegion = RegionInfo.CurrentRegion.Name

            Args = Environment.GetCommandLineArgs()
            ' Only a client whose AppName is "steam" checks the command line. A "steam" argument,
            ' a local host or connection port 7001 each set HasSteamRun.
            If ClientData.AppName = "steam" Then
                For i As Integer = 0 To UBound(Args)
                    If Args(i) = "steam" Then HasSteamRun = True
                Next
                If IsLocalHost Or Connection.Port = 7001 Then HasSteamRun = True
                HasSteamRun = True
                If Not HasSteamRun Then
                    frmMainGame.tmrConnect.Enabled = False
                    MsgBox("Please run DarkStory from Steam launcher")
                    DestroyGame()
                    Exit Sub
                End If
            End If

            SetStatus("Loading Language")
            Load_FileLanguage()
            LoadHelp()
            File_ContentGuide(False)

            SetStatus("Loading Version")
            Load_Version()

            ' CheckVersion runs only after Load_Version has read the version data.
            GameVersion = CheckVersion()

            SetStatus("Loading Settings")

            GettingMap = True
            ' ChrW(34) is the double quote character.
            vbQuote = ChrW(34)


            LoadMapRegion("")

            File_LoadUI()
            File_LoadButton()

            SetStatus("Check Language")
            ' A CheckLang of 0 marks a language that was never chosen. The language becomes "ES"
            ' when the current culture's three-letter ISO code is "spa" and "EN" otherwise, and
            ' otherFileName forces the resolution search below.
            If Options.CheckLang = 0 Then
                otherFileName = True
                Options.Lang = IIf(CultureInfo.CurrentCulture.ThreeLetterISOLanguageName = "spa", "ES", "EN")
                Options.CheckLang = True
            End If

            ' And binds tighter than Or, so this reads otherFileName Or (width too large And
            ' height too large). Example: a 1920x1080 preset on a 1366x768 desktop exceeds both
            ' sizes and triggers the search. On a 1680x1200 desktop only the width exceeds, so it
            ' does not.
            If otherFileName = True Or SetScreenResolution(Options.Resolution).x > myDesktopSize.Width And SetScreenResolution(Options.Resolution).y > myDesktopSize.Height Then
                ' Presets 0 to 8 are scanned for one that matches the desktop size exactly, and
                ' the first match is chosen in full screen. If none matches by i = 8, preset 7 in
                ' a window is used instead. Both branches call SetScreenZoom and raise
                ' UpdateScreen so the new size is applied.
                For i As Integer = 0 To 8
                    If SetScreenResolution(CByte(i)).x = myDesktopSize.Width And SetScreenResolution(CByte(i)).y = myDesktopSize.Height Then
                        Options.Resolution = CByte(i)
                        Options.FullScreen = True
                        FullScreen = True
                        UpdateScreen = True

                        SetScreenZoom(True, False)
                        Exit For
                    ElseIf i = 8 Then
                        Options.Resolution = 7
                        Options.FullScreen = False
                        SetScreenZoom(True, False)
                        FullScreen = False
                        UpdateScreen = True

                    End If
                Next
            End If

            SetStatus("Loading Files")
            LoadLight()
            LoadMapAnimation()
            LoadFileQuestTalk()
            ' A Minigame instance is created only to call load; the instance itself is not kept.
            Call New Minigame().load()
            ' Randomize seeds the Visual Basic Rnd generator from the system timer.
            Randomize()

            Captcha = CreateCaptcha()

            frmMainGame.Text = "DarkStory Online"

            SetStatus("Checking Graphics")
            CheckGraphicFiles(MyTexture.Tex_View)

            SetStatus("Intialise UI")

            If Not loadInterface() Then saveInterface()

            ' False selects the restore path of InitialiseGUI: saved visibility, X2/Y2 positions
            ' and option buttons, not the resolution re-layout.
            InitialiseGUI(False)


            LoadFileFont()

            Load_World()

            If ClientData.AppName = "steam" Then
                SetStatus("Loading Steam API")
                ' Any text left in ErrorMessage is shown only when it is not empty. The connect
                ' timer is stopped before the client is destroyed.
                If Not InitSteam(ErrorMessage) Then
                    frmMainGame.tmrConnect.Enabled = False
                    If Not String.IsNullOrEmpty(ErrorMessage) Then MsgBox(ErrorMessage)
                    DestroyGame()
                    Exit Sub
                End If
                GameCardSteam = New clsGameCard().getGameCards()
            End If

            SetStatus("Loading Graphics")

            'Load graphics
            InitGraphics()

            ' StopClientLoad is read right after InitGraphics. When it is set, startup ends here
            ' with Started still False, and GameLoop is never entered.
            If StopClientLoad Then
                SetStatus("Client Outdated")
                Exit Sub
            End If

            For i = 143 To 144
                loadItemTexture(i)
            Next
            Ping = -1
            idOn = True
            Newspaper.selPoll = 1

            ' Offsets for the four direction arrows. Directions 1 (12, 0) and 2 (12, 23) sit at
            ' the middle of the top and bottom of a 0 to 23 span, and 3 (0, 12) and 4 (23, 12) at
            ' the middle of its left and right sides.
            DirArrowX(1) = 12
            DirArrowY(1) = 0
            DirArrowX(2) = 12
            DirArrowY(2) = 23
            DirArrowX(3) = 0
            DirArrowY(3) = 12
            DirArrowX(4) = 23
            DirArrowY(4) = 12

            ' Set paperdoll draw order
            setPaperdollOrder()
            SetCashPaperdollOrder()
            ArrowSelect = 1

            ' Reset the high index
            MapNpc_HighIndex = 0
            MapItems_HighIndex = 0
            registerSelBox = 1

            SetStatus("Starting Game")


            File_PaperdollOffset(False)

            Started = True
            CardSelectedIndex = 1

            frmmaingamevisible = True

            ' State 16 sets MenuGUIs to 16, so that screen is the one showing when GameLoop
            ' starts.
            MenuState(16)

            gameLoad = True
            GameLoop()

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Resets each object table through its own Clear routine, with bounds chosen per table.
    ''' Animations use a fixed 255 and items a fixed 2000. Players include MAX_PLAYERS and puzzles
    ''' include MaxPuzzles, while quests, morals and crafting stop one short of their MAX constant.
    ''' A change to an allocation bound in InitRedim means checking the matching loop here.
    ''' </summary>
    Public Sub Clear_Objects()

        ClearMap()
        ClearResources()
        ClearNpcs()
        ClearMapAnimations()
        ClearFrames()
        ClearAllSpell()
        ClearAllShop()

        For i = 0 To 255
            ClearAnimation(CUShort(i))
        Next

        For i = 0 To MAX_PLAYERS
            ClearPlayer(CUShort(i))
        Next

        For i = 0 To 2000
            ClearItem(CUShort(i))
        Next

        For i = 0 To MAX_QUESTS - 1
            ClearQuest(CUShort(i))
        Next

        For i = 0 To MAX_MORAL - 1
            ClearMoral(CUShort(i))
        Next

        For i = 0 To MaxPuzzles
            ClearPuzzle(i)
        Next


        For i = 0 To MAX_CRAFTING - 1
            ClearCrafting(i)
        Next

    End Sub

    ''' <summary>
    ''' allFriends and each friend's paperdoll are sized inclusively, holding MAX_FRIENDS + 1 and
    ''' (Equipment.count - 1) + 1 entries. The blacklist holds 51 names (0 to 50). The hotbar selection
    ''' goes back to slot 0.
    ''' </summary>
    Public Sub ClearCPlayer()
        ReDim CPlayer.friends.allFriends(MAX_FRIENDS)
        ReDim CPlayer.friends.blacklist(50)
        For j As Integer = 0 To MAX_FRIENDS
            ReDim CPlayer.friends.allFriends(j).paperdoll((Equipment.count - 1))
        Next

        CPlayer.hotbar.selected = 0
        ReDim CPlayer.hotbar.allHotbar(MAX_HOTBAR - 1)
    End Sub

    ''' <summary>
    ''' Recreates the per-session profession data. PlayerProfession gets MAX_PROFESSION + 1 entries,
    ''' each with MAX_UPGRADE upgrade levels; PlayerStore.List gets MAX_PROFESSION entries and
    ''' MyPlayer.keys six. InitRedim and PlayerLogOut both call this, so every session starts with
    ''' the same shapes.
    ''' </summary>
    Public Sub ClearPlayerCache()
        ' Clear Player
        ReDim PlayerProfession(MAX_PROFESSION)
        For i = 0 To MAX_PROFESSION
            ReDim PlayerProfession(i).upgrade(0 To MAX_UPGRADE - 1)
        Next
        ReDim PlayerStore.List(MAX_PROFESSION - 1)
        ReDim MyPlayer.keys(5)
    End Sub

    ''' <summary>
    ''' Allocates the client's global arrays, then fills the fixed cash shop category table. A VB
    ''' ReDim bound is the highest index, so ReDim A(N) gives N + 1 entries and the MAX - 1 forms
    ''' give exactly MAX. Arrays nested inside structure elements are separate objects, so each
    ''' element gets its own ReDim in a loop; skipping one leaves that inner array Nothing.
    ''' InitClient calls this before Clear_Objects.
    ''' </summary>
    Public Sub InitRedim()

        ' GetEnumMax gives one slot per distinct MyServerMod value.
        ReDim ServerOption.Mode(GetEnumMax(Of MyServerMod))
        ReDim Profession(MAX_PROFESSION)
        For i = 0 To MAX_PROFESSION
            ReDim Profession(i).Upgrade(MAX_UPGRADE - 1)
            For j As Integer = 0 To MAX_UPGRADE - 1
                ' Upgrade names, descriptions and bonuses get three entries each, 0 To 2.
                ' Emoticons names, Events.Name and QuestTalk languages use the same width.
                ReDim Profession(i).Upgrade(j).name(0 To 2)
                ReDim Profession(i).Upgrade(j).desc(0 To 2)
                ReDim Profession(i).Upgrade(j).bonus(0 To 2)
            Next
        Next

        ReDim Emoticons(MAX_EMOJISHEET)
        ' This loop and the Forge loop below start at 1, so entry 0 of Emoticons and of Forge
        ' keeps its inner array Nothing.
        For i = 1 To MAX_EMOJISHEET
            ReDim Emoticons(i).Name(0 To 2)
        Next

        ReDim Forge(MaxForge)
        For i = 1 To MaxForge
            ReDim Forge(i).requirement(0 To 10)
        Next

        ReDim RandomItem(MAX_RANDOM_ITEM)

        For i = 0 To MAX_RANDOM_ITEM
            ReDim RandomItem(i).item(0 To 10)
        Next

        ReDim CreditLines(MaxCreditLines)

        ReDim Events.Players(10)
        ReDim Events.Name(0 To 2)

        ' A bound of Equipment.count - 1 yields Equipment.count slots. ResetPlayerWear and
        ' PlayerLogOut recreate PlayerWear the same way.
        ReDim PlayerWear((Equipment.count - 1))

        ' Player Awards
        ReDim PlayerAwards(MAX_AWARD_INTERFACE - 1)

        ' Player Vars
        ReDim PlayerVars(MAX_PLAYER_VARIABLE)

        ' Player Combo
        ReDim PlayerCombo(MAX_PLAYER_COMBO)

        ReDim PlayerQuest(MAX_QUESTS)

        ' Player Card
        ReDim PlayerCards(MAX_CARDS)

        ' Player Craft
        ReDim PlayerCraft(MAX_CRAFTING)

        ' Player Elements to Mage
        ReDim PlayerElement(Elements.Count - 1)

        ' Player Solar
        ReDim PlayerSolar(MaxPlayerSolar)

        ' Player Buffs
        ReDim PlayerBuffs(MAX_BUFFS - 1)

        'PlayerMastery
        ReDim PlayerMaster(MAX_MASTERIES - 1)

        'PlayerEmoji
        ReDim PlayerEmoji(MAX_EMOJIS - 1)

        'PlayerCalaveras
        ReDim PlayerCalaveras(MySkulls.Bronze)

        ' Each bank slot from 0 to MAX_BANK_SLOTS carries a six-entry stat array, 0 to 5.
        ReDim PlayerBank.Item(MAX_BANK_SLOTS)
        For i = 0 To MAX_BANK_SLOTS
            ReDim PlayerBank.Item(i).stat(5)
        Next

        ' Every inventory slot from 0 to MAX_INV gets MAX_ENHANCE upgrade entries.
        ReDim PlayerInv(MAX_INV)
        For i = 0 To MAX_INV
            ReDim PlayerInv(i).enhancement.upgrade(MAX_ENHANCE - 1)
        Next

        ' PlayerLogOut calls these two as well, so a first session and every later one start with
        ' the same friend, hotbar and profession arrays.
        ClearCPlayer()
        ClearPlayerCache()

        ReDim DailyCheck(28)

        ReDim ComboCache(3)
        ' Vector2 fields are set to (0, 0) here and in the puzzle, light, card, map animation and
        ' content guide loops below, so each element starts at the origin.
        ReDim AnimatedText(MAX_ANIMTEXT - 1)
        For i = 0 To MAX_ANIMTEXT - 1
            AnimatedText(i).GetPos = New Vector2(0, 0)
        Next

        ReDim Puzzle(MaxPuzzles)
        For i = 0 To MaxPuzzles
            Puzzle(i).Point = New Vector2(0, 0)
            Puzzle(i).Size = New Vector2(0, 0)
            Puzzle(i).SwitchPos = New Vector2(0, 0)
            ' Cube(3, 3) is a 4 by 4 grid, with indexes 0 to 3 on both axes.
            ReDim Puzzle(i).Cube(3, 3)
        Next
        Map.Puzzle = New QuadVector(0, 0, 0, 0)
        Map.Drill = New QuadVector(0, 0, 0, 0)
        ReDim Map.Npc(MAX_MAP_NPCS)

        ReDim Light(MAX_LIGHTS)
        For i = 0 To MAX_LIGHTS
            Light(i).OffSet = New Vector2(0, 0)
        Next

        ReDim MapNpc(MAX_MAP_NPCS)
        For i = 0 To MAX_MAP_NPCS
            ClearMapNpc(i)
        Next

        ' AnimInstance entries are cleared right after allocation, the same pattern used for
        ' MapNpc above and for Quest and Condition below.
        ReDim AnimInstance(MAX_ANIMINSTANCE)

        For i = 0 To MAX_ANIMINSTANCE
            ClearAnimInstance(CUShort(i))
        Next
        ' Quest has MAX_QUESTS + 1 entries and all of them are cleared here; Clear_Objects later
        ' clears only 0 to MAX_QUESTS - 1.
        ReDim Quest(MAX_QUESTS)

        For i = 0 To MAX_QUESTS
            ClearQuest(CUShort(i))
        Next

        ' Party.Member(4) holds five entries, 0 to 4.
        ReDim Party.Member(4)


        ' CharData slots 0 to 3 get an Equip array of 17 entries, and CashEquip and Invisible
        ' arrays of 13 each. ClearChar rebuilds slots 1 to 3 with the same shapes, so a change
        ' here must be repeated there.
        For i = 0 To 3
            ReDim CharData(i).Equip(16)
            ReDim CharData(i).CashEquip(12)
            ReDim CharData(i).Invisible(12)
        Next

        ReDim Projectil(MAX_PROJECTILES)
        For i = 0 To MAX_PROJECTILES
            ' Int gets MyProjectilInt.Count entries, indexes 0 to MyProjectilInt.Count - 1.
            ReDim Projectil(i).Int(MyProjectilInt.Count - 1)
        Next

        ReDim Moral(MAX_MORAL - 1)
        For i = 0 To MAX_MORAL - 1
            ' Each Moral entry has 26 flags, 0 to 25, and one int per distinct MyMoralInt value.
            ReDim Moral(i).bool(25)
            ReDim Moral(i).int(GetEnumMax(Of MyMoralInt))
        Next

        ReDim Frames(255)
        ReDim Card(MAX_CARDS)
        For i = 0 To MAX_CARDS
            Card(i).Offset = New Vector2(0, 0)
        Next

        ReDim Crafting(MAX_CRAFTING)
        For i = 0 To MAX_CRAFTING
            ' ItemReq and ItemVal are parallel arrays with the same bound, so index k is valid in
            ' both.
            ReDim Crafting(i).ItemReq(MAX_CRAFT_ITEM)
            ReDim Crafting(i).ItemVal(MAX_CRAFT_ITEM)
        Next

        ' Number shares the MAX_ANIMINSTANCE bound, and each entry holds 11 Num and 11 Width
        ' values.
        ReDim Number(MAX_ANIMINSTANCE)
        For i = 0 To MAX_ANIMINSTANCE
            ReDim Number(i).Num(10)
            ReDim Number(i).Width(10)
        Next

        ReDim Sound(255)

        ' MapAnimation has two levels: 301 entries, each with MAX_MAP_ANIMATIONS + 1 animations.
        ' Every animation's CustomSize starts at (0, 0).
        ReDim MapAnimation(MAX_ANIMINSTANCE)
        For i = 0 To MAX_ANIMINSTANCE
            ReDim MapAnimation(i).Anim(MAX_MAP_ANIMATIONS)
            For j As Integer = 0 To MAX_MAP_ANIMATIONS
                MapAnimation(i).Anim(j).CustomSize = New Vector2(0, 0)
            Next
        Next

        ' Font has 256 entries, each with 26 Ascii and 26 Width values.
        ReDim Font(255)
        For i = 0 To 255
            ReDim Font(i).Ascii(25)
            ReDim Font(i).Width(25)
        Next

        ReDim World(30)

        ' Each quest talk has three language entries, 0 to 2, and each language holds
        ' MAX_QUEST_TALK_LINE message lines and sprite lines.
        ReDim QuestTalk(MAX_QUESTS_TALK - 1)
        For i = 0 To MAX_QUESTS_TALK - 1
            ReDim QuestTalk(i).Lang(2)
            For j As Integer = 0 To 2
                ReDim QuestTalk(i).Lang(j).Message(MAX_QUEST_TALK_LINE - 1)
                ReDim QuestTalk(i).Lang(j).Sprite(MAX_QUEST_TALK_LINE - 1)
            Next
        Next

        ReDim Language(MAX_LANGUAGE - 1)
        For i = 0 To MAX_LANGUAGE - 1
            ' Each language table holds 1001 texts, indexes 0 to 1000.
            ReDim Language(i).Text(1000)
        Next

        ReDim RegisterStr(5)
        ReDim TaskMsg(4)
        ReDim LogMsg(MAX_LOGMSG)

        ReDim MapSounds(MAX_MAPS)
        ReDim MapSound(MAX_MAPS)

        ' For every map, Item, ItemVal and Luck are parallel arrays sharing the bound
        ' MAX_MAP_TOPO_ITEMS.
        ReDim MapTopo(MAX_MAPS)
        For i = 0 To MAX_MAPS
            ReDim MapTopo(i).Item(MAX_MAP_TOPO_ITEMS)
            ReDim MapTopo(i).ItemVal(MAX_MAP_TOPO_ITEMS)
            ReDim MapTopo(i).Luck(MAX_MAP_TOPO_ITEMS)
        Next

        ReDim WeatherParticle(255)

        ' GUIWindow is not resized here, so it must already hold at least 256 windows. Each window
        ' gets 51 button slots, 0 to 50.
        For i = 0 To 255
            ReDim GUIWindow(i).button(50)
        Next

        ReDim Buttons(500)
        ReDim Condition(MAX_CONDITION)

        For i = 0 To MAX_CONDITION
            ClearCondition(CUShort(i))
        Next

        ' Map and PlayersOfMap use bound 300, the same bound MapList gets below.
        ReDim AdminInfo.Map(300)
        ReDim AdminInfo.Puzzle(MaxPuzzles)
        ReDim AdminInfo.PlayersOfMap(300)

        ' Every rank section holds MaxPlayerRank + 1 players, and every ranked player carries a
        ' paperdoll sized like PlayerWear.
        ReDim PlayerRank.Rank(MAX_RANK_SECTION)
        For i = 0 To MAX_RANK_SECTION
            ReDim PlayerRank.Rank(i).Players(MaxPlayerRank)
            For j As Integer = 0 To MaxPlayerRank
                ReDim PlayerRank.Rank(i).Players(j).paperdoll((Equipment.count - 1))
            Next
        Next

        ReDim PlayerRank.newspaper.paperdoll((Equipment.count - 1))
        ReDim PlayerRank.ByPVP.Players(MaxPVPRank)

        ' There is one MapRank entry per distinct MapRankEnum value, each sized to MaxPVPRank like
        ' ByPVP.
        ReDim PlayerRank.MapRank(GetEnumMax(Of MapRankEnum))
        For i = 0 To GetEnumMax(Of MapRankEnum)
            ReDim PlayerRank.MapRank(i).Players(MaxPVPRank)
        Next

        ' Assigning Nothing resets all of PlayerClasses, including Hunter.Arrow, so the arrow
        ' array is allocated again on the next line. PlayerLogOut repeats this pair for Hunter
        ' alone.
        PlayerClasses = Nothing

        ReDim PlayerClasses.Hunter.Arrow(3)

        ReDim Awards(MAX_NEWAWARDS - 1)
        For i = 0 To MAX_NEWAWARDS - 1
            ReDim Awards(i).Level(30)
        Next

        ' MapRegion is not resized here; entries 0 to 70 each get two names.
        For i = 0 To 70
            ReDim MapRegion(i).name(0 To 1)
        Next

        ReDim FontData(20)
        For i = 0 To 20
            ReDim FontData(i).font(255)
        Next

        ReDim CashShop(MAX_CASHSHOP_CATES - 1)
        For i = 0 To MAX_CASHSHOP_CATES - 1
            ReDim CashShop(i).Slot(100)
        Next

        ' Both names of every map list entry start as empty strings instead of Nothing.
        ReDim MapList(300)
        For i = 0 To 300
            ReDim MapList(i).Name(1)
            MapList(i).Name(0) = ""
            MapList(i).Name(1) = ""
        Next

        ReDim Category(MAX_CASH_CATEGORIES)
        For i = 0 To MAX_CASH_CATEGORIES
            ' SubCategory(10) caps every category at ten subcategories. Equipments below already
            ' fills index 10, so adding another one there needs a larger bound.
            ReDim Category(i).SubCategory(10)
        Next


        ReDim Newspaper.Poll(3)
        ReDim Newspaper.WorldBoss(1)


        ReDim ContentGuide(MAX_CONTENTGUIDE)

        For i = 0 To MAX_CONTENTGUIDE
            ReDim ContentGuide(i).Category(MAX_CONTENTGUIDE_CATEGORY)
            For j = 0 To MAX_CONTENTGUIDE_CATEGORY
                ContentGuide(i).Category(j).MapPosition = New Vector2(0, 0)
                ReDim ContentGuide(i).Category(j).Reward(15)
            Next
        Next

        'NEWCASHSHOP
        Category(1).Name = "New"
        ' Categories 1 to 4 use SubCategory indexes 1 to MaxSub, and index 0 is unused. MaxSub
        ' must equal the last filled index: New 2, Equipments 10, Use 8, Mount 1. The stored
        ' values are subcategory numbers and appear in display order, not in numeric order.
        Category(1).SubCategory(1) = 0
        Category(1).SubCategory(2) = 18

        Category(1).MaxSub = 2

        Category(2).Name = "Equipments"
        Category(2).SubCategory(1) = 1
        Category(2).SubCategory(2) = 2
        Category(2).SubCategory(3) = 12
        Category(2).SubCategory(4) = 3
        Category(2).SubCategory(5) = 13
        Category(2).SubCategory(6) = 16
        Category(2).SubCategory(7) = 15
        Category(2).SubCategory(8) = 11
        Category(2).SubCategory(9) = 6
        Category(2).SubCategory(10) = 10

        Category(2).MaxSub = 10

        Category(3).Name = "Use"
        Category(3).SubCategory(1) = 4
        Category(3).SubCategory(2) = 8
        Category(3).SubCategory(3) = 5
        Category(3).SubCategory(4) = 7
        Category(3).SubCategory(5) = 9
        Category(3).SubCategory(6) = 17
        Category(3).SubCategory(7) = 20
        Category(3).SubCategory(8) = 19
        Category(3).MaxSub = 8

        Category(4).Name = "Mount"
        Category(4).SubCategory(1) = 14
        Category(4).MaxSub = 1

        ' The shop opens on category 1, New, at its first subcategory.
        CashCategory = 1
        CashSubCategory = 1
    End Sub

    ''' <summary>
    ''' Fills two named color sets through ColorRGBA, all fully opaque with alpha 255.
    ''' hairColor.White reuses dfColor, and Black in both sets is (100, 100, 100) rather than (0, 0,
    ''' 0).
    ''' </summary>
    Public Sub InitColors()
        hairColor.White = dfColor
        hairColor.Black = ColorRGBA(100, 100, 100, 255)
        hairColor.Brown = ColorRGBA(131, 66, 38, 255)
        hairColor.LightBrown = ColorRGBA(200, 111, 31, 255)
        hairColor.Yellow = ColorRGBA(255, 202, 19, 255)
        hairColor.Gray = ColorRGBA(255, 232, 162, 255)
        hairColor.Red = ColorRGBA(206, 25, 25, 255)
        hairColor.Orange = ColorRGBA(255, 120, 0, 255)
        hairColor.Pink = ColorRGBA(255, 108, 208, 255)
        hairColor.SkyBlue = ColorRGBA(103, 236, 241, 255)
        hairColor.MudBrown = ColorRGBA(179, 139, 110, 255)
        hairColor.IceBlue = ColorRGBA(144, 173, 194, 255)
        hairColor.Magenta = ColorRGBA(189, 176, 203, 255)
        hairColor.DarkGray = ColorRGBA(126, 122, 122, 255)
        hairColor.Orange2 = ColorRGBA(255, 164, 0, 255)
        hairColor.BrownOrange = ColorRGBA(226, 96, 13, 255)
        hairColor.BrownWood = ColorRGBA(124, 85, 70, 255)
        hairColor.GrayYellow = ColorRGBA(247, 247, 216, 255)
        hairColor.Atenuar = ColorRGBA(111, 101, 81, 255)
        hairColor.LightBrown2 = ColorRGBA(146, 104, 44, 255)

        With getColor
            .Red = ColorRGBA(255, 0, 0, 255)
            .Blue = ColorRGBA(0, 0, 255, 255)
            .Green = ColorRGBA(0, 255, 0, 255)
            .Lilac = ColorRGBA(90, 20, 77, 255)
            .Original = ColorRGBA(255, 255, 255, 255)
            .Black = ColorRGBA(100, 100, 100, 255)
            .Yellow = ColorRGBA(255, 255, 0, 255)
            .Orange = ColorRGBA(255, 165, 0, 255)
            .Aquamarine = ColorRGBA(127, 255, 212, 255)
            .Brown = ColorRGBA(165, 42, 42, 255)
            .Cyan = ColorRGBA(0, 255, 255, 255)
            .SkyBlue = ColorRGBA(135, 206, 250, 255)
            .Gray = ColorRGBA(128, 128, 128, 255)
            .Magenta = ColorRGBA(255, 0, 255, 255)
            .Pink = ColorRGBA(255, 192, 203, 255)
        End With
    End Sub

    ''' <summary>
    ''' Each of slots 1 to 12 appears exactly once in positions 1 to 12, and position 0 is unused.
    ''' When changing the order, swap values so that no slot is drawn twice or skipped.
    ''' </summary>
    Private Sub SetCashPaperdollOrder()
        ' Set paperdoll draw order
        ReDim CashPaperdollOrder(12)
        CashPaperdollOrder(1) = 1
        CashPaperdollOrder(2) = 8
        CashPaperdollOrder(3) = 5
        CashPaperdollOrder(4) = 2
        CashPaperdollOrder(5) = 9
        CashPaperdollOrder(6) = 7
        CashPaperdollOrder(7) = 3
        CashPaperdollOrder(8) = 12
        CashPaperdollOrder(9) = 10
        CashPaperdollOrder(10) = 11
        CashPaperdollOrder(11) = 4
        CashPaperdollOrder(12) = 6
    End Sub

    ''' <summary>
    ''' PaperdollOrder positions 1 to 16 hold each of slots 1 to 16 once, and so does every
    ''' PaperdollList(j).Item. PaperdollList has four entries, and entries 2 and 3 share one
    ''' sequence. In each case, Body and Head equal the Item position assigned right after them; for
    ''' example, case 0 has Body 4 and Head 7.
    ''' </summary>
    Public Sub setPaperdollOrder()
        ' Set paperdoll draw order
        ReDim PaperdollOrder(16)
        PaperdollOrder(1) = 2
        PaperdollOrder(2) = 11
        PaperdollOrder(3) = 7
        PaperdollOrder(4) = 3
        PaperdollOrder(5) = 12
        PaperdollOrder(6) = 10
        PaperdollOrder(7) = 1
        PaperdollOrder(8) = 4

        PaperdollOrder(9) = 9
        PaperdollOrder(10) = 5
        PaperdollOrder(11) = 13
        PaperdollOrder(12) = 14
        PaperdollOrder(13) = 16
        PaperdollOrder(14) = 15
        PaperdollOrder(15) = 6
        PaperdollOrder(16) = 8

        ReDim PaperdollList(0 To 3)

        For j As Byte = 0 To 3
            ReDim PaperdollList(j).Item(16)

            Select Case j
                Case 0
                    PaperdollList(j).Item(1) = 6
                    PaperdollList(j).Item(2) = 8
                    PaperdollList(j).Item(3) = 1
                    PaperdollList(j).Body = 4
                    PaperdollList(j).Item(4) = 11
                    PaperdollList(j).Item(5) = 7
                    PaperdollList(j).Item(6) = 12
                    PaperdollList(j).Head = 7
                    PaperdollList(j).Item(7) = 3
                    PaperdollList(j).Item(8) = 4
                    PaperdollList(j).Item(9) = 10
                    PaperdollList(j).Item(10) = 16
                    PaperdollList(j).Item(11) = 9
                    PaperdollList(j).Item(12) = 5
                    PaperdollList(j).Item(13) = 13
                    PaperdollList(j).Item(14) = 14
                    PaperdollList(j).Item(15) = 15
                    PaperdollList(j).Item(16) = 2
                Case 1
                    PaperdollList(j).Item(1) = 2
                    PaperdollList(j).Body = 2
                    PaperdollList(j).Item(2) = 11
                    PaperdollList(j).Item(3) = 7
                    PaperdollList(j).Item(4) = 4
                    PaperdollList(j).Head = 5
                    PaperdollList(j).Item(5) = 3
                    PaperdollList(j).Item(6) = 12
                    PaperdollList(j).Item(7) = 10
                    PaperdollList(j).Item(8) = 16
                    PaperdollList(j).Item(9) = 1
                    PaperdollList(j).Item(10) = 9
                    PaperdollList(j).Item(11) = 5
                    PaperdollList(j).Item(12) = 13
                    PaperdollList(j).Item(13) = 14
                    PaperdollList(j).Item(14) = 15
                    PaperdollList(j).Item(15) = 6
                    PaperdollList(j).Item(16) = 8
                Case 2, 3
                    PaperdollList(j).Item(1) = 2
                    PaperdollList(j).Item(2) = 8
                    PaperdollList(j).Body = 3
                    PaperdollList(j).Item(3) = 11
                    PaperdollList(j).Head = 4
                    PaperdollList(j).Item(4) = 7
                    PaperdollList(j).Item(5) = 12
                    PaperdollList(j).Item(6) = 10
                    PaperdollList(j).Item(7) = 16
                    PaperdollList(j).Item(8) = 4
                    PaperdollList(j).Item(9) = 9
                    PaperdollList(j).Item(10) = 5
                    PaperdollList(j).Item(11) = 13
                    PaperdollList(j).Item(12) = 14
                    PaperdollList(j).Item(13) = 15
                    PaperdollList(j).Item(14) = 3
                    PaperdollList(j).Item(15) = 1
                    PaperdollList(j).Item(16) = 6

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Lays out windows 1 to 83 in one of two modes. With ChangeRes False, each window gets its
    ''' visibility back from IsVisible, except windows 35, 50, 52 and 58, and its position from
    ''' X2/Y2; option buttons are then marked. With ChangeRes True, only the listed windows whose
    ''' pic is a valid UI texture are moved for the new screen size. Both modes end by attaching a
    ''' new clsUI_Currency to the currency window, and exceptions go to GetExceptionInfo.
    ''' </summary>
    Public Sub InitialiseGUI(ChangeRes As Boolean)

        Try
            UI_Chat.Scroll = 1

            For i As Integer = 1 To 83
                If Not IsNothing(GUIWindow((i))) Then
                    With GUIWindow((i))
                        If ChangeRes Then
                            'the UI of new resolution
                            Select Case i
                                Case 5, 6, 7, 9, 17, 18, 19, 23, 24, 25, 30, 38, 53, 55, 60, 61, 65, 74, 75, 76, 77, 78
                                    ' pic must lie between 1 and the UI texture count; any other
                                    ' value leaves the window where it is.
                                    If .pic > 0 And .pic <= GraphicFiles(MyTexture.UI).Max Then
                                        If .defaultScreenPosition > 0 Then
                                            ' A positive defaultScreenPosition anchors the window,
                                            ' with its default offsets scaled by ScreenZoom. X is
                                            ' centered for anchors 1, 4 and 5, measured from the
                                            ' right edge for 3, 8 and 9, offset by half the width
                                            ' for 6 and 7, and used as is otherwise. Example:
                                            ' ScreenWidth 1280, window width 400, defaultX 10,
                                            ' zoom 1 and anchor 1 give X = 640 - 200 + 10 = 450.
                                            Dim newScreenPosition = New Vector2(.defaultX * ScreenZoom, .defaultY * ScreenZoom)
                                            Select Case GUIWindow((i)).defaultScreenPosition
                                                Case 1, 4, 5
                                                    .X = (ScreenWidth / 2) - (GetUISize(i).x / 2) + newScreenPosition.x
                                                Case 3, 8, 9
                                                    .X = ScreenWidth - (GetUISize(i).x / 2) - newScreenPosition.x
                                                Case 6, 7
                                                    .X = -(GetUISize(i).x / 2) + newScreenPosition.x
                                                Case Else
                                                    .X = newScreenPosition.x
                                            End Select
                                            ' Y follows the same scheme. It is centered for 1, 2
                                            ' and 3, measured from the bottom for 5, 7 and 9, and
                                            ' offset by half the height for 4, 6 and 8; any other
                                            ' anchor leaves Y unchanged.
                                            Select Case GUIWindow((i)).defaultScreenPosition
                                                Case 1, 2, 3
                                                    .Y = (ScreenHeight / 2) - (GetUISize(i).y / 2) + newScreenPosition.y
                                                Case 5, 7, 9
                                                    .Y = ScreenHeight - (GetUISize(i).y / 2) - newScreenPosition.y
                                                Case 4, 6, 8
                                                    .Y = -(GetUISize(i).y / 2) + newScreenPosition.y
                                            End Select
                                        Else
                                            ' Unanchored windows still at (0, 0) take the saved
                                            ' position OptionsInterface.Pos(i - 1), since window i
                                            ' is stored at index i - 1, when either saved
                                            ' coordinate is positive. Otherwise they are centered
                                            ' on their texture size, and Exit Select skips the
                                            ' clamp below.
                                            If .X = 0 And .Y = 0 Then
                                                If OptionsInterface.Pos(i - 1).x > 0 Or OptionsInterface.Pos(i - 1).y > 0 Then
                                                    .X = OptionsInterface.Pos(i - 1).x
                                                    .Y = OptionsInterface.Pos(i - 1).y
                                                Else
                                                    If Not IsNothing(Tex_UI(.pic).graphic.texture) Then
                                                        .X = (ScreenWidth / 2) - (Tex_UI(.pic).graphic.texture.Size.X / 2)
                                                        .Y = (ScreenHeight / 2) - (Tex_UI(.pic).graphic.texture.Size.Y / 2)
                                                    End If
                                                    Exit Select
                                                End If
                                            End If
                                            ' Pulls the window back inside the screen by its
                                            ' overflow. Example: X 1100 with texture width 300 and
                                            ' ScreenWidth 1280 overflows by 120, so X becomes 980.
                                            ' A texture wider than the screen ends at a negative
                                            ' X.
                                            If Not IsNothing(Tex_UI(.pic).graphic.texture) Then
                                                If .X + Tex_UI(.pic).graphic.texture.Size.X > ScreenWidth Then
                                                    .X -= (.X + Tex_UI(.pic).graphic.texture.Size.X - ScreenWidth)
                                                End If
                                                If .Y + Tex_UI(.pic).graphic.texture.Size.Y > ScreenHeight Then
                                                    .Y -= (.Y + Tex_UI(.pic).graphic.texture.Size.Y - ScreenHeight)
                                                End If
                                            End If
                                        End If
                                    End If
                            End Select
                        Else
                            Select Case i
                                ' This case is left empty on purpose: these four windows keep
                                ' their current Visible value, but they still get X2/Y2 below.
                                Case 35, 50, 52, 58
                                Case Else
                                    .Visible = .IsVisible
                            End Select
                            .X = .X2
                            .Y = .Y2
                        End If
                    End With
                End If
            Next

            ' Each option marks one button of a pair with state 3, chosen by the option's value;
            ' the other button's state is not changed here.
            If Not ChangeRes Then

                If Options.Sound Then
                    Buttons(9).state = 3
                Else
                    Buttons(10).state = 3
                End If

                If Options.Music Then
                    Buttons(11).state = 3
                Else
                    Buttons(12).state = 3
                End If

                If Options.FullScreen Then
                    Buttons(15).state = 3
                Else
                    Buttons(16).state = 3
                End If

                If Options.VSync Then
                    Buttons(69).state = 3
                Else
                    Buttons(77).state = 3
                End If

                If Options.UI.Cooldown Then
                    Buttons(300).state = 3
                Else
                    Buttons(301).state = 3
                End If

                If Options.Debug Then
                    Buttons(13).state = 3
                Else
                    Buttons(14).state = 3
                End If

                ' Resolution 0 marks button 91, and any other resolution marks 92.
                If Options.Resolution = 0 Then
                    Buttons(91).state = 3
                Else
                    Buttons(92).state = 3
                End If

                If Options.UI.BigEmoticon Then
                    Buttons(280).state = 3
                Else
                    Buttons(281).state = 3
                End If

                If Options.Game.PlayerName Then
                    Buttons(304).state = 3
                Else
                    Buttons(305).state = 3
                End If
            End If

            ' Runs in both modes for windows 0 to 83, so every call replaces the currency window's
            ' class object with a new one.
            For i As Integer = 0 To 83
                With GUIWindow((i))
                    Select Case i
                        Case UIEnum.CURRENCY
                            .GetClass = New clsUI_Currency()
                    End Select
                End With
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Validates login input and shows a localized notice at the first failure. Both strings are
    ''' trimmed first, so outer spaces are dropped rather than rejected: " bob " is checked as
    ''' "bob". Each username character must pass isNameLegal and must not be a space, underscore,
    ''' hyphen or plus. Both lengths must then fall within their MIN and MAX constants, and the
    ''' password must pass CheckSpecialChar. The notice picks the English or Spanish field name from
    ''' GetClientLanguage, and an exception also yields False.
    ''' </summary>
    Public Function IsUserLegal(Username As String, Password As String) As Boolean
        Try
            Username = Trim$(Username)
            Password = Trim$(Password)

            For i As Integer = 1 To Username.Length
                Dim letter As String = Mid$(Username, i, 1)
                Select Case letter
                    Case ChrW(4)
                        idDialogue = idDialogue.Remove(i - 1, 1)
                End Select

                If Not isNameLegal(AscW(letter)) Or letter = " " Or letter = "_" Or letter = "-" Or letter = "+" Then

                    CreateGameNotify(GetText(Lang.Account_IllegalName, {IIf(GetClientLanguage() = MyLanguage.EN, "Username", "Nombre de Usuario")}), False)
                    Return False
                End If
            Next

            If Len(Username) < MIN_USERNAME_LENGTH Then
                CreateGameNotify(GetText(Lang.Account_MinLetter, {IIf(GetClientLanguage() = MyLanguage.EN, "account", "cuenta"), CStr(MIN_USERNAME_LENGTH)}), False)
                Return False
            End If

            If Len(Username) > MAX_USERNAME_LENGTH Then
                CreateGameNotify(GetText(Lang.Account_MaxLetter, {IIf(GetClientLanguage() = MyLanguage.EN, "account", "cuenta"), CStr(MAX_USERNAME_LENGTH)}), False)
                Return False
            End If

            If Len(Password) < MIN_PASSWORD_LENGTH Then
                CreateGameNotify(GetText(Lang.Account_MinLetter, {IIf(GetClientLanguage() = MyLanguage.EN, "password", "contraseña"), CStr(MIN_PASSWORD_LENGTH)}), False)
                Return False
            End If

            If Len(Password) > MAX_PASSWORD_LENGTH Then
                CreateGameNotify(GetText(Lang.Account_MaxLetter, {IIf(GetClientLanguage() = MyLanguage.EN, "password", "contraseña"), CStr(MAX_PASSWORD_LENGTH)}), False)
                Return False
            End If

            If CheckSpecialChar(Password) Then
                CreateGameNotify(GetText(Lang.Account_IllegalName, {IIf(GetClientLanguage() = MyLanguage.EN, "Password", "Contraseña")}), False)
                Return False
            End If
            Return True

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Accepts only characters whose Asc code is 32 to 126, so a tab or a line break fails. The
    ''' message box appears at the first bad character, and an empty string passes.
    ''' </summary>
    Public Function isStringLegal(sInput As String) As Boolean
        Dim i As Long
        For i = 1 To Len(sInput)
            If (Asc(Mid$(sInput, i, 1)) < 32) Or (Asc(Mid$(sInput, i, 1)) > 126) Then
                MsgBox("You cannot use high ASCII characters in your name, please re-enter.", vbOKOnly, "DarkStory Online")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Resets the bank, shop, trade, forge and cash shop flags on entering the game. On a demo
    ''' server, the two demo quest players get fixed classes and forceOpenDailyCheck is cleared.
    ''' Otherwise a pending forceOpenDailyCheck opens the newspaper once, starting a background
    ''' download of the cover if it has no texture yet, and then the flag is cleared. Music is
    ''' stopped last.
    ''' </summary>
    Public Sub GameInit()

        frmMainGame.Focus()

        InBank = False
        InShop = 0
        InTrade = 0
        InForge = 0
        InCashShop = 0

        ShowTrackTip = True

        Select Case ServerOption.Demo
            Case True
                DemoQuest.POneClass = 1
                DemoQuest.PTwoClass = 3
                forceOpenDailyCheck = False
            Case Else
                If forceOpenDailyCheck Then
                    If Not ServerOption.Demo Then
                        If IsNothing(Newspaper.Cover.Texture) Then
                            ' The cover URL becomes the thread argument; if the URL is Nothing,
                            ' StartThread starts the thread without one.
                            StartThread(New Thread(AddressOf Download_FanArt), Newspaper.Cover.Url)
                        End If
                        GUIAction(UIEnum.NEWSPAPER, False, False)
                    End If
                    forceOpenDailyCheck = False
                End If
        End Select

        StopMusic()

    End Sub
    ''' <summary>
    ''' Publishes the stage caption and processes pending window messages, so the loading screen can
    ''' repaint between the blocking steps of InitClient.
    ''' </summary>
    Public Sub SetStatus(Caption As String)
        LoadStatus = Caption
        DoEvents()
    End Sub

    ''' <summary>
    ''' Picks the class-specific variant of a message. All six markers, |1| to |6|, act as the same
    ''' separator and empty parts are dropped, so variants are chosen by their order, not by the
    ''' number inside a marker. Example: "Hi knight|2|Hi mage" splits into two parts. Class 2 gets
    ''' "Hi mage", class 3 falls back to the first part, and class 0 gets the whole message
    ''' unchanged.
    ''' </summary>
    Public Function ConvClassString(Msg As String) As String
        Dim Str() As String
        Dim playerClass As Integer
        playerClass = Player(MyIndex).GetClass
        If Msg = "" Then
            ConvClassString = Msg
        Else
            Str = Msg.Split(New [String]() {"|1|", "|2|", "|3|", "|4|", "|5|", "|6|"}, StringSplitOptions.RemoveEmptyEntries)
            If IsNothing(Str) Then
                ConvClassString = Msg
            Else
                If playerClass = 0 Then
                    ConvClassString = Msg
                Else
                    If playerClass > Str.Length Then
                        ConvClassString = Str(0)
                    Else : ConvClassString = Str(playerClass - 1)
                    End If

                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns one random part of a "|"-separated list with empty parts dropped, so "a||b|c" has
    ''' three candidates. The rand(0, Length - 1) result is used as the index and must stay inside
    ''' that range. A message made only of pipes comes back unchanged.
    ''' </summary>
    Public Function ConvRandomString(Msg As String) As String
        Dim Str() As String
        Dim RndStr As Integer
        Str = Msg.Split(New Char() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        If IsNothing(Str) Then
            ConvRandomString = Msg
        Else
            If Str.Length > 0 Then
                RndStr = CInt(rand(0, Str.Length - 1))
                ConvRandomString = Str(RndStr)
            Else
                ConvRandomString = Msg
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds text from decimal UTF-16 code units separated by spaces, commas, periods,
    ''' semicolons or tabs, skipping blank tokens. Example: "72;105;" gives "Hi", the inverse of
    ''' Conv_Uni. A token that is not a number makes CInt throw, and that exception is not caught
    ''' here.
    ''' </summary>
    Public Function Conv_String(Message As String) As String
        Dim sUnicode As New StringBuilder()
        Dim x() As String
        x = Message.Split(New [Char]() {" "c, ","c, "."c, ";"c, ControlChars.Tab})
        For Each number As String In x
            If number.Trim() <> "" Then
                sUnicode.Append(ChrW(CInt(number)).ToString())
            End If
        Next
        Conv_String = sUnicode.ToString()

    End Function
    Public Function Conv_Uni(inx As String) As String
        Dim i As Integer
        Dim f As String = ""
        If inx = Nothing Or inx = "" Then
            f = "I miss this."
            Conv_Uni = f
        Else
            For i = 0 To inx.Length - 1
                f = f & AscW(inx(i)) & ";"
            Next
            Conv_Uni = f
        End If
    End Function

    ''' <summary>
    ''' Writes "R;G;B;A;" with a trailing semicolon. ConvStringToRGBA reads it back and skips the
    ''' empty token after the last semicolon.
    ''' </summary>
    Public Function ConvRGBAToString(color As SFML.Graphics.Color) As String
        Return String.Format("{0};{1};{2};{3};", color.R, color.G, color.B, color.A)
    End Function

    ''' <summary>
    ''' Parses up to four channels by token position, splitting on spaces, commas, periods,
    ''' semicolons and tabs. Null or empty input becomes opaque white, and fewer than four tokens
    ''' returns dfColor. An empty or non-numeric token leaves its channel at 0, and values above 255
    ''' are cut to 255. Example: "10;20;30;" has four tokens, the last one empty, so the result is
    ''' (10, 20, 30, 0), fully transparent. An InvalidCastException keeps whatever channels were
    ''' already set.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ConvStringToRGBA(Str As String) As SFML.Graphics.Color
        Dim s() As String
        Dim ConvRGBA As SFML.Graphics.Color

        If String.IsNullOrEmpty(Str) Then
            Str = "255;255;255;255;"
        End If

        Dim v = 0
        s = Str.Split(New Char() {" "c, ","c, "."c, ";"c, ControlChars.Tab})
        Try
            If UBound(s) < 3 Then
                ConvStringToRGBA = dfColor
                Exit Function
            End If
            For Each sTemp As String In s
                v += 1
                If sTemp.Trim <> "" And IsNumeric(sTemp) Then
                    If sTemp > 255 Then sTemp = CStr(255)
                    Select Case v
                        Case 1
                            ConvRGBA.R = Int(sTemp)
                        Case 2
                            ConvRGBA.G = Int(sTemp)
                        Case 3
                            ConvRGBA.B = Int(sTemp)
                        Case 4
                            ConvRGBA.A = Int(sTemp)
                    End Select
                End If
            Next
        Catch ex As InvalidCastException
        End Try
        ConvStringToRGBA = ConvRGBA
    End Function
    ''' <summary>
    ''' Pings a fixed public host, and any exception counts as offline. With showMessage, a
    ''' successful ping means the game server is the problem, so the server-offline text is shown;
    ''' otherwise the no-internet text is shown. The result is returned either way.
    ''' </summary>
    Public Function CheckInternetConnection(Optional showMessage As Boolean = False) As Boolean
        Try
            CheckInternetConnection = My.Computer.Network.Ping("www.google.com")
        Catch
            CheckInternetConnection = False
        End Try
        If showMessage Then
            CreateGameNotify(GetText(CInt(IIf(CheckInternetConnection, Lang.game_ServerOffline, Lang.error_NoInternetConnection)), Nothing), False)
        End If
        Return CheckInternetConnection
    End Function

    ''' <summary>
    ''' Clears character slots 1 to 3, resets the terms of service flag and the notice text, and
    ''' fades back to menu screen 9. MenuState(9) and PlayerLogOut use the same screen.
    ''' </summary>
    Public Sub BackToMenu()
        For i = 1 To 3
            ClearChar(CByte(i))
        Next
        TermsOfServiceBool = False
        GameNotify.Text = ""
        fadeOut = True
        MenuGUIs = 9
    End Sub
    ''' <summary>
    ''' Dispatches menu actions by number. Every state that sends a request checks IsConnected
    ''' first. Without a connection, most fall back to BackToMenu and CheckInternetConnection(True),
    ''' while login only shows the connection notice and stays on its screen. Screen-only states
    ''' just set MenuGUIs, some after initUI.
    ''' </summary>
    Public Sub MenuState(State As Integer)
        Select Case State
            Case 5 'Add char
                If IsConnected() Then
                    Dim x As Byte = 0
                    Dim i As Integer
                    ' The hair sent to the server is the index within this class's Hair list whose
                    ' Male sprite (SexSelect 0) or Female sprite equals the hair picked in
                    ' createChar. If no index matches, 0 is sent.
                    For i = 1 To UBound(Classes(createChar.ClassSelect).Hair) - 1
                        If x > 0 Then Exit For
                        If createChar.SexSelect = 0 Then
                            If Classes(createChar.ClassSelect).Hair(i).Male = createChar.Hair(createChar.HairSelect).Male Then
                                x = CByte(i)
                                Exit For
                            End If
                        Else
                            If Classes(createChar.ClassSelect).Hair(i).Female = createChar.Hair(createChar.HairSelect).Female Then
                                x = CByte(i)
                                Exit For
                            End If
                        End If
                    Next
                    Send_AddChar(charDialogue, createChar.SexSelect, CByte(createChar.ClassSelect), createChar.SpriteSelect, x, createChar.HairTintSelect)
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If
            Case 0 'New Account
                If IsConnected() Then
                    ' RegisterStr is passed in the order 1, 4, 3, 2, not in index order, and must
                    ' stay aligned with SendNewAccount's parameters.
                    SendNewAccount(RegisterStr(1), RegisterStr(4), RegisterStr(3), RegisterStr(2))
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If
            Case 2 'login
                ' While signinCooldownTime is running, the request is ignored without any notice.
                If signinCooldownTime > 0 Then Exit Sub
                If IsConnected() Then
                    SetStatus("Connected, sending login information...")
                    ' AccountName is recorded from the same idDialogue text before the request is
                    ' sent.
                    AccountName = idDialogue
                    Send_Login(idDialogue, passCorrect)
                Else : CheckInternetConnection(True)
                End If
            Case 4 'New Character
                If IsConnected() Then
                    ' Before the server is asked, the new-character UI is opened, button 33 is
                    ' marked, and the name and sex choice are reset, so a previous attempt does
                    ' not carry over.
                    initUI(UIEnum.UI_MENU_NEWCHAR, -1)
                    Buttons(33).state = 3
                    charDialogue = ""
                    createChar.SexSelect = 0
                    LoadGifsTextures()
                    MenuGUIs = RenderState.NewChar
                    SendRequestNewChar()
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If

            Case 7 'Load Character
                If IsConnected() Then
                    MenuGUIs = RenderState.UseChar
                    SendRequestUseChar()
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If

            Case 6 'Delete Character
                If IsConnected() Then
                    SendRequestDelChar()
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If

            Case 9 'Home Menu
                TermsOfServiceBool = False
                ' A stored Launcher option below 2 starts DownloadLauncher every time the home
                ' menu is entered.
                Dim index = Options.Launcher
                If index < 2 Then
                    DownloadLauncher()
                End If
                PlayMusic("bgm_darkstory.ASM", 0.25F)
                MenuGUIs = 9

            Case 10 'Register
                MenuGUIs = 10

            Case 12 'Discord
                MenuGUIs = 12

            Case 16 'Credit
                MenuGUIs = 16

            Case 18 'Password Recovery
                If IsConnected() Then
                    Send_ResetPassword(ResetPassStr(1))
                    ' A new captcha is generated after the request; unlike in InitClient, its
                    ' return value is not assigned here.
                    CreateCaptcha()
                    CreateGameNotify("Waiting Server Responses", True)
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If
            Case 19 'username
                If IsConnected() Then
                    Send_GetUsername(GetUserStr(1))
                    CreateCaptcha()
                    CreateGameNotify("Waiting Server Responses", True)
                Else
                    BackToMenu()
                    CheckInternetConnection(True)
                End If
            Case 14 'Credits
                initUI(UIEnum.CREDITS, -1)
                MenuGUIs = 14
                CreateCredits()

            Case 13 'Global Options
                initUI(UIEnum.SETTINGS, -1)
                MenuGUIs = 13
                ResetTempOptions()

            Case 17 'Account
                initUI(UIEnum.ACCOUNT, -1)
                MenuGUIs = 17
        End Select 'state

    End Sub

    ''' <summary>
    ''' Tries to connect, waiting up to 3000 ticks per attempt, and retries by calling itself with i
    ''' + 1. Reaching i = 4 returns False without trying. Example: starting at 1 makes at most three
    ''' attempts, about nine seconds in total, while an existing connection returns True at once.
    ''' </summary>
    Public Function ConnectToServer(i As Integer) As Boolean
        Dim tick As Long

        ConnectToServer = False

        If IsConnected() Then Return True

        If i = 4 Then
            Return False
        End If

        tick = GetTickCount()

        ' Connect to server
        Connect()

        ' Processes window messages and sleeps 20 ms per pass, so the UI stays responsive.
        ' preloadTextures divides GetTickCount by 1000 for seconds, so 3000 here is three seconds.
        Do While Not IsConnected() And GetTickCount() <= tick + 3000
            DoEvents()
            Sleep(20)
        Loop

        If IsConnected() Then Return True

        ' The return value is still False at this point, so the retry runs after every timed-out
        ' attempt.
        If Not ConnectToServer Then ConnectToServer = ConnectToServer(i + 1)
    End Function

    ''' <summary>
    ''' CInt throws OverflowException for values beyond the Integer range.
    ''' </summary>
    Public Sub Sleep(milleseconds As Long)
        Thread.Sleep(CInt(milleseconds))
    End Sub

    ''' <summary>
    ''' Processes pending window messages on the calling thread, so event handlers can run before
    ''' this returns.
    ''' </summary>
    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Public Function FileExist(file_path) As Boolean
        Return File.Exists(file_path)
    End Function


    ''' <summary>
    ''' Tears the client down in this order: flags, the connect timer, graphics, music, sounds, the
    ''' socket, and finally Application.Exit. Application.Exit only asks the message loops to close
    ''' and then returns, so callers such as InitClient exit right after calling this.
    ''' </summary>
    Public Sub DestroyGame()
        InGame = False
        GameDestroyed = True
        frmMainGame.tmrConnect.Enabled = False
        DestroyGraphics()
        DestroyMusic()
        StopAllSound()

        If Not IsNothing(PlayerSocket) Then PlayerSocket.Close()
        PlayerSocket = Nothing
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Maps the local player's race to a fixed starting quest number (race 1 to quest 2, race 2 to
    ''' 56, race 3 to 8) and returns that quest's slot from GetPlayerQuestNum. Any other race
    ''' returns 0.
    ''' </summary>
    Public Function GetBasicQuest() As Integer
        Dim sname As String = ""
        Select Case GetPlayerRace(MyIndex, sname)
            Case 1
                Return GetPlayerQuestNum(MyIndex, 2)
            Case 3
                Return GetPlayerQuestNum(MyIndex, 8)
            Case 2
                Return GetPlayerQuestNum(MyIndex, 56)
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Searches PlayerQuest slots 1 to the player's AmountOfQuests for questNum and returns the
    ''' first matching slot, or 0 if none matches. Index only supplies the count; the slots read are
    ''' the local PlayerQuest array.
    ''' </summary>
    Public Function GetPlayerQuestNum(Index As Integer, questNum As Integer) As Integer
        Dim i As Long, n As Integer

        n = Player(Index).AmountOfQuests
        Dim qnUse As Integer = 0
        For i = 1 To n
            If PlayerQuest(i).QuestNum = questNum Then
                qnUse = i
                Exit For
            End If
        Next
        Return qnUse
    End Function
    'Get to know if talking with npc or opening a menu
    Public Function inString() As Boolean
        ' True while chat is being typed, while window 15, 56 or 68 is visible, or while the
        ' dialog window is shown with a nonzero Choice.Code.
        If OnChat Then Return True
        If GUIWindow(15).Visible Then Return True
        If GUIWindow(56).Visible Then Return True
        If GUIWindow(UIEnum.DIALOG).Visible And Choice.Code Then Return True
        If GUIWindow(68).Visible Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Moves a window to the front of UIList, position 0, keeping the other windows in order behind
    ''' it. Nothing changes when no windows are counted, the window is hidden, window 15 is visible,
    ''' or only one window is listed. While the right-player window is visible, only that window may
    ''' be raised, and not while window 56 is on top. Example: raising 9 in [3, 7, 9] gives [9, 3,
    ''' 7].
    ''' </summary>
    Public Sub UpGUI(GUI_WINDOW As Integer)
        Dim i As Integer, temp As Integer, newIndex As Integer = -1, indexGui As Integer
        Dim Ar() As Integer

        Try
            If GUIWindowIndex > 0 Then
                If Not GUIWindow(GUI_WINDOW).Visible Then Exit Sub
                If GUIWindow(15).Visible Then Exit Sub
                If UIList.Count = 1 Then Exit Sub

                If GUIWindow(UIEnum.RIGHTPLAYER).Visible Then
                    If UIList(0) = 56 Then Exit Sub
                    If GUI_WINDOW <> UIEnum.RIGHTPLAYER Then Exit Sub
                End If

                ' Collects every other window among the first GUIWindowIndex entries, in order,
                ' and records where the raised window was.
                For i = 0 To GUIWindowIndex - 1
                    If UIList(i) = GUI_WINDOW Then
                        indexGui = i
                    Else
                        newIndex += 1
                        ReDim Preserve Ar(newIndex)
                        Ar(newIndex) = UIList(i)
                    End If
                Next
                If indexGui > 0 Then UIList.RemoveAt(indexGui)
                ' With two or more other windows, the list is rebuilt as the raised window
                ' followed by the others; this also prepends a window that was not listed before.
                ' With exactly one other window, the two are swapped in place, so [3, 9] becomes
                ' [9, 3].
                If Ar.Length > 1 Then
                    UIList.Clear()
                    UIList = New List(Of Integer)
                    UIList.Add(GUI_WINDOW)
                    For i = 0 To Ar.Length - 1
                        UIList.Add(Ar(i))
                    Next
                ElseIf indexGui > 0 Then
                    UIList.Add(GUI_WINDOW)
                    temp = UIList(0)
                    UIList(0) = GUI_WINDOW
                    UIList(CInt(GUIWindowIndex - 1)) = temp
                End If

            End If
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

    'Can draw button
    Public Function CanDrawButton(windowUI As UIEnum, Optional numButton As Integer = 0) As Boolean
        Dim buttonIdx() As Integer = {}
        Dim tmpi As Integer

        Select Case windowUI
            Case UIEnum.CASHSHOP
                If Not WaitingCoupon Then CanDrawButton = True
            Case UIEnum.CASHPOPUP
                ' Gift / Send
                buttonIdx = New Integer() {GUIWindow(windowUI).button(3), GUIWindow(windowUI).button(4)}
                CanDrawButton = True
                ' Buttons 3 and 4 of the popup are drawn only when CashShopPopUpType is 3.
                If CashShopPopUpType <> 3 Then
                    If Not Array.IndexOf(buttonIdx, numButton) < 0 Then CanDrawButton = False
                End If
            Case UIEnum.CHARACTER
                ' Stats
                If Player(MyIndex).GetStatPoints > 0 Then CanDrawButton = True
            Case UIEnum.SHOP
                Select Case Shop(InShop).Type
                    Case ShopType.Characters
                        buttonIdx = New Integer() {97, 189, 190}
                        If Not Array.IndexOf(buttonIdx, numButton) < 0 Then Return True
                    Case ShopType.Exchanger
                        buttonIdx = New Integer() {97, 189, 190}
                        If Not Array.IndexOf(buttonIdx, numButton) < 0 Then Return True
                    Case ShopType.Cica
                        buttonIdx = New Integer() {GUIWindow(windowUI).button(6), GUIWindow(windowUI).button(7)}
                        If Not Array.IndexOf(buttonIdx, numButton) < 0 Then Return True
                    Case Else
                        ' In other shops, buttons 97 and 45 are always drawn. Button 44 is drawn
                        ' only when BuyRate is above 0 or the price item is 1251, and 417 only for
                        ' price item 1251; an excluded button leaves 0 in the list.
                        buttonIdx = New Integer() {97, CInt(IIf(Shop(InShop).BuyRate > 0 Or Shop(InShop).PriceItem = 1251, 44, 0)), 45,
                        CInt(IIf(Shop(InShop).PriceItem = 1251, 417, 0))}
                        If Not Array.IndexOf(buttonIdx, numButton) < 0 Then Return True
                End Select
            Case UIEnum.PROFESSION
                ' Profession
                Select Case numButton
                    Case 234, 321 To 329
                        ' Button 234 maps to upgrade 0, and buttons 321 to 329 map to upgrades 1
                        ' to 9 (number - 320), so 323 checks upgrade 3. The button is drawn only
                        ' when the profession has points left and that upgrade has a MaxLevel
                        ' above 0 that is not yet reached.
                        tmpi = CInt(IIf(numButton = 234, 0, numButton - 320))
                        CanDrawButton = PlayerProfession(SelectedProfession).points > 0 And _
                            Profession(SelectedProfession).Upgrade(tmpi).MaxLevel > 0 And PlayerProfession(SelectedProfession).upgrade(tmpi) < Profession(SelectedProfession).Upgrade(tmpi).MaxLevel
                    Case Else
                        Return True
                End Select
            Case UIEnum.BANK
                If InBank = False Then
                    Return False
                End If

                Select Case numButton
                    Case 332 To 336
                        ' Drawn when 80 × (numButton - 332) + 8 is at most 296. Buttons 332 to 335
                        ' give 8, 88, 168 and 248 and are drawn, while 336 gives 328 and is not.
                        Return Not 296 < 80 * (numButton - 332) + 8
                End Select
                Return True
            Case UIEnum.RANK
                Select Case numButton
                    ' Button 4 is never drawn. Buttons 5 to 8 need sub-tab 1 or 2, and 9 and 10
                    ' need sub-tab 1. The cases compare button numbers read from the window and
                    ' are checked from top to bottom.
                    Case GUIWindow(windowUI).button(4)
                        ' Back Page
                        Return False
                    Case GUIWindow(windowUI).button(5), GUIWindow(windowUI).button(6), GUIWindow(windowUI).button(7)
                        Return RankSubTab = 1 Or RankSubTab = 2
                    Case GUIWindow(windowUI).button(9), GUIWindow(windowUI).button(10)
                        Return RankSubTab = 1
                    Case GUIWindow(windowUI).button(8)
                        Return RankSubTab = 1 Or RankSubTab = 2
                    Case Else
                        Return True
                End Select

            Case UIEnum.CURRENCY
                CanDrawButton = True
                ' For currency menus 2, 10 and 12 with a non-stackable item selected, buttons 3
                ' and 4 are hidden; every other button stays drawn.
                If (CurrencyMenu = 10 Or CurrencyMenu = 12 Or CurrencyMenu = 2) And tmpCurrencyItem > 0 Then
                    'normal item
                    If Not Item(PlayerInv(tmpCurrencyItem).id).Stackable Then
                        buttonIdx = New Integer() {GUIWindow(windowUI).button(3), GUIWindow(windowUI).button(4)}
                        Return Array.IndexOf(buttonIdx, numButton) < 0
                    End If
                End If

            Case UIEnum.PLAYERSTORE
                CanDrawButton = True

                Select Case (numButton)
                    ' The order button is drawn only for the store's own vendor while Status is
                    ' off; a running store or a visitor hides it.
                    Case GUIWindow(windowUI).button(3)
                        ' Order
                        If PlayerStore.Status And PlayerStore.Vendor = MyIndex Then
                            Return False
                        Else
                            If PlayerStore.Vendor <> MyIndex Then
                                Return False
                            End If
                        End If

                    ' For the vendor, buttons 4 to 8 are hidden while the store runs. Otherwise
                    ' each shows only when the slot at numButton - 411 holds an item, so these
                    ' button numbers and the PlayerStoreData indexes must stay aligned. Visitors
                    ' always see these buttons.
                    Case GUIWindow(windowUI).button(4) To GUIWindow(windowUI).button(8)
                        If PlayerStore.Vendor = MyIndex Then
                            If PlayerStore.Status Then
                                Return False
                            End If
                            Return PlayerStoreData(numButton - 411).item.id > 0
                        End If
                        Return True
                End Select
            Case UIEnum.RIGHTPLAYER
                ' On the player's own profile only buttons 1 and 2 are drawn; on another player's
                ' profile every button is drawn.
                If Player(MyIndex).GetName = RightPlayer_SelectedPlayer Then
                    buttonIdx = New Integer() {GUIWindow(windowUI).button(1), GUIWindow(windowUI).button(2)}
                    If Not Array.IndexOf(buttonIdx, numButton) < 0 Then Return True
                Else
                    Return True
                End If

            Case UIEnum.MINIGAMES
                ' Button 7 shows for minigame type 0. Buttons 1 to 6 map to slots 0 to 5 by their
                ' offset from button 1, which assumes consecutive numbers; a slot with both
                ' category and subcategory 0 hides its button. Button 169 is never drawn.
                If numButton = GUIWindow(windowUI).button(7) And selectedMinigameType = 0 Then Return True
                For k As Integer = 1 To 6
                    If numButton = GUIWindow(windowUI).button(k) Then
                        tmpi = GUIWindow(windowUI).button(k) - GUIWindow(windowUI).button(1)
                        If MinigameList(selectedMinigameType).slot(tmpi).category = 0 And MinigameList(selectedMinigameType).slot(tmpi).subcategory = 0 Then
                            Return False
                        End If
                    End If
                Next k
                Return numButton <> 169
            Case UIEnum.STRENGTHGAME
                ' The strength game hides this window's buttons while it is active; the spinner
                ' wheel shows them according to its result flag.
                Return Not interfaceStrengthGameInstance.active
            Case UIEnum.SPINNERWHEEL
                Return interfaceSpinnerWheelInstance.result
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Adds a log message unless the exact same text is already in LogMsg slots 1 to 8. The
    ''' comparison is case-sensitive and ignores color.
    ''' </summary>
    Public Sub CheckLogMsg(msg As String, Color As SFML.Graphics.Color)
        Dim i As Integer

        Dim CanWriteMGS As Boolean = True

        For i = 1 To 8
            If LogMsg(i).Msg = msg Then
                CanWriteMGS = False
                Exit For
            End If
        Next i
        If CanWriteMGS Then CreateLogMsg(msg, Color)

    End Sub

    ''' <summary>
    ''' Loads the npc, pet, spell icon, background, item, award and paperdoll texture sets, raising
    ''' loadingTextures six times in total, so anything reading it as progress must expect that
    ''' count. It then fades to the main menu and appends the elapsed seconds since TimeToStart to
    ''' the errors log file.
    ''' </summary>
    Public Sub preloadTextures()
        init_Mounts()
        Init_Texture(Tex_Npc, MyTexture.npc, "sprites\sprite_npc\", False, False)
        Init_Texture(Tex_Pet, MyTexture.pet, "sprites\sprite_pet\", False, False)
        loadingTextures += 1

        InitPlayers()
        Init_Texture(Tex_SpellIcon, MyTexture.spell, "spellicons\", False, False)
        loadingTextures += 1
        Init_Texture(Tex_PlayerBackground, MyTexture.PlayerBackground, "playerbackground\", False, False)
        Init_Texture(Tex_Item, MyTexture.item, "icons\", False, False)
        loadingTextures += 1
        Init_Texture(Tex_Awards, MyTexture.Award, "GUI\awards\", False, False)
        loadingTextures += 1
        Init_Texture(PaperDollGFX, MyTexture.Paperdoll, "sprites\sprite_texture\", False, False)
        loadingTextures += 1
        loadingTextures += 1

        fadeOut = True
        MenuState(RenderState.Menu)

        'done loading
        AddTextToFile((GetTickCount - TimeToStart) / 1000, "\logs\errors.txt")

    End Sub

    ''' <summary>
    ''' Computes A × Percent / 100 with / division, so the result is a Double returned as Object and
    ''' is not rounded: Percentage(250, 30) is 75 and Percentage(5, 30) is 1.5. The ByRef parameters
    ''' are not modified.
    ''' </summary>
    Public Function Percentage(ByRef A As Integer, ByRef Percent As Integer)
        Return (A * Percent) / 100
    End Function
    ''' <summary>
    ''' Compares red, green and blue only, so two colors that differ only in alpha count as equal.
    ''' </summary>
    Public Function CompareColor(Color1 As SFML.Graphics.Color, Color2 As SFML.Graphics.Color) As Boolean
        CompareColor = False
        If Color1.R <> Color2.R Then Exit Function
        If Color1.G <> Color2.G Then Exit Function
        If Color1.B <> Color2.B Then Exit Function
        CompareColor = True
    End Function

    Public Function byteArrayToImage(byteArrayIn() As Byte) As Image
        Dim returnImage As Image = Nothing
        Dim ms As New MemoryStream(byteArrayIn, 0, byteArrayIn.Length)

        ' Convert byte[] to Image
        ms.Write(byteArrayIn, 0, byteArrayIn.Length)
        ' Image.FromStream decodes any format GDI+ recognizes and throws ArgumentException for
        ' data it cannot read.
        returnImage = Drawing.Image.FromStream(ms, True)
        ms.Dispose()
        Return returnImage
    End Function

    ''' <summary>
    ''' Takes base64 text, not a path: the text is decoded to bytes and then to an image. Null or
    ''' empty text, bad base64 and unreadable image data all return Nothing.
    ''' </summary>
    Public Function GetImageFromFile(srcfile As String) As Image
        Try
            If String.IsNullOrEmpty(srcfile) Then
                GetImageFromFile = Nothing
                Exit Function
            End If

            Dim byteArrayIn() As Byte = Convert.FromBase64String(srcfile)
            GetImageFromFile = byteArrayToImage(byteArrayIn)
        Catch ex As Exception
            GetImageFromFile = Nothing
        End Try
    End Function

    Public Function GetMusicFromBytes(musicBytes() As Byte) As Stream
        Return New MemoryStream(musicBytes)
    End Function

    ''' <summary>
    ''' Shifts every UTF-16 code unit by +16, or by -16 when optEnc is True, so calling it with True
    ''' and then with False restores the input. Example: "A" (65) with optEnc False becomes "Q"
    ''' (81).
    ''' </summary>
    Public Function encVersion(codeTo As String, optEnc As Boolean) As String
        Dim myConstant = 16
        Dim inString = ""
        If optEnc Then myConstant -= 32
        For a = 0 To codeTo.Length - 1
            inString = inString & ChrW(AscW(codeTo(a)) + myConstant)
        Next
        encVersion = inString
    End Function

    ''' <summary>
    ''' Rebuilds PlayerWear from the local player's equipment. Each normal equipment id, then each
    ''' cash equipment id, is stored at the slot GetEquipmentByNum returns, so a cash item replaces
    ''' a normal item mapped to the same slot. Slot 16 is always left at 0, and the cash shop
    ''' preview direction is reset to 1.
    ''' </summary>
    Public Sub ResetPlayerWear()
        ReDim PlayerWear((Equipment.count - 1))
        Dim x As Byte

        For i As Integer = 1 To (Equipment.count - 1)
            If Player(MyIndex).equipment.normal(i).id > 0 Then

                x = CByte(GetEquipmentByNum(Player(MyIndex).equipment.normal(i).id))
                PlayerWear(x) = Player(MyIndex).equipment.normal(i).id
                If x = 16 Then PlayerWear(x) = 0
            End If


        Next

        For i As Integer = 1 To (CashEquipment.Equipment_Count - 1)
            If Player(MyIndex).CashEquipment(i).num > 0 Then
                x = CByte(GetEquipmentByNum(Player(MyIndex).CashEquipment(i).num))
                PlayerWear(x) = Player(MyIndex).CashEquipment(i).num
                If x = 16 Then PlayerWear(x) = 0
            End If

        Next

        CashShopPlayerDir = 1

    End Sub

    ''' <summary>
    ''' Ends the current tutorial step by setting tutorialIndex to -1 once its goal is met. Step 10
    ''' counts as met when IsInEsia is True, and is abandoned if none of spell slots 1 to 255 holds
    ''' a summon spell. Otherwise it needs a summon spell on the hotbar; if there is none, a red
    ''' notice is shown and the step stays. Step 28 also sets DisableMonsterCatchTutorial, and an
    ''' exception counts as met.
    ''' </summary>
    Public Sub ClearTutorial()
        Dim Result As Boolean
        Try
            Select Case tutorialIndex
                Case 10
                    If IsInEsia() Then
                        Result = True
                    Else

                        For i = 1 To 255
                            If Spell(PlayerSpells(i).Spell).Type = SpellType.Summon Then
                                Exit For
                            Else

                                If i = 255 Then
                                    tutorialIndex = -1
                                    Exit Sub
                                End If
                            End If

                        Next

                        For i = 1 To MAX_HOTBAR - 1
                            If CPlayer.hotbar.allHotbar(i).type = PlayerLocal.CharHotbar.Hotbar.HotbarSlotType.spell And Spell(CPlayer.hotbar.allHotbar(i).slot).Type = SpellType.Summon Then
                                Result = True
                                Exit For
                            End If
                        Next

                        If Result = False Then AddText(GetText(681, Nothing), getColor.Red, Nothing, False, 0)
                    End If
                Case 28
                    DisableMonsterCatchTutorial = True
                    Result = True
                Case Else
                    Result = True
            End Select
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Result = True
        End Try

        If Result Then tutorialIndex = -1

    End Sub

    ''' <summary>
    ''' Absolute difference of two integers; (3, 10) and (10, 3) both give 7.
    ''' </summary>
    Public Function GetNumberDifference(A As Integer, B As Integer) As Integer
        If A > B Then
            Return A - B
        Else
            Return B - A
        End If
    End Function

    ' :::::::::::::::::::::::::::::::::::::
    ' :: Change Screen Resolution Logic  ::
    ' :::::::::::::::::::::::::::::::::::::
    Enum ScreenResolution
        Normal = 0
        Small = 1
        Fullscreen = 2
    End Enum

    ''' <summary>
    ''' Normal and Small leave full screen if it is active, store Options.Resolution 0 or 1, and set
    ''' DoTheResChange. Fullscreen only turns full screen on and keeps the stored resolution.
    ''' UpdateScreen is raised only when the full screen state actually changes, and any other value
    ''' does nothing.
    ''' </summary>
    Public Sub ChangeGameResolution(Resolution As Integer)


        Select Case Resolution
            Case ScreenResolution.Normal, ScreenResolution.Small
                ' set the options
                If FullScreen Then
                    Options.FullScreen = False
                    FullScreen = False
                    UpdateScreen = True
                End If
                Options.Resolution = CByte(IIf(Resolution = 0, 0, 1))
                DoTheResChange = True
            Case ScreenResolution.Fullscreen
                ' set the options
                If Not FullScreen Then
                    Options.FullScreen = True
                    FullScreen = True
                    UpdateScreen = True
                End If
        End Select

    End Sub

    ' :::::::::::::::::::::::::::
    ' :: String-to-Hex function ::
    ' :::::::::::::::::::::::::::
    Public Function StringToHex(str As String) As String
        Dim sTemp As String
        Dim sHex As String
        Dim i As Long

        Try
            'Convert string to hexadecimal
            sHex = ""
            ' Each character becomes two uppercase hex digits of its Asc code, padded with a
            ' leading zero, so "Hi" gives "4869" and a tab gives "09". If an exception occurs, the
            ' result is Nothing.
            For i = 1 To Len(str)
                sTemp = Hex$(Asc(Mid$(str, i, 1)))
                If Len(sTemp) = 1 Then sTemp = "0" & sTemp
                sHex = sHex & sTemp
            Next

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            sHex = Nothing
        End Try
        Return sHex
    End Function

    ''' <summary>
    ''' Reads the text two hex digits at a time and turns each pair into the character with that
    ''' code, so "4869" gives "Hi". This reverses StringToHex for ASCII text. An odd length or a
    ''' non-hex pair throws, and the function returns Nothing.
    ''' </summary>
    Public Function HexToStr(Data As String) As String
        Dim sUnicode As String = ""

        Try
            For c = 0 To Data.Length - 1 Step 2
                sUnicode &= ChrW(CInt("&H" & Data.Substring(c, 2))).ToString
            Next

            HexToStr = sUnicode
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' True means the text is rejected: Nothing, empty, any character failing isNameLegal, or any
    ''' space, hyphen, underscore or plus. This is the same character rule IsUserLegal applies to
    ''' usernames.
    ''' </summary>
    Public Function CheckSpecialChar(Text As String) As Boolean
        Dim text2 As String
        If String.IsNullOrEmpty(Text) Then Return True

        For i = 1 To Text.Length
            text2 = Mid(Text, i, 1)
            If Not isNameLegal(AscW(text2)) Then Return True

            Select Case text2
                Case " ", "-", "_", "+"
                    Return True
                Case Else
            End Select
        Next

        Return False
    End Function

    ''' <summary>
    ''' If assigning the cursor throws, the default cursor is used instead.
    ''' </summary>
    Public Sub LoadGameCursor(Cursor As Cursor)
        Try
            frmMainGame.picscreen.Cursor = Cursor
        Catch ex As Exception
            frmMainGame.picscreen.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing argument starts the thread with Start(); otherwise Start(Var) is used. .NET allows
    ''' Start(Var) only for threads built on a parameterized delegate and throws
    ''' InvalidOperationException for the others.
    ''' </summary>
    Public Sub StartThread(ByRef tempThread As Thread, Var As Object)
        If IsNothing(Var) Then
            tempThread.Start()
        Else
            tempThread.Start(Var)
        End If
    End Sub

    ''' <summary>
    ''' Sums Int(0) of every item in equipment slots 1 to Equipment.count - 1 of a playing player;
    ''' empty slots add nothing. A player who is not playing gets Nothing, which is 0 for an
    ''' Integer.
    ''' </summary>
    Public Function GetPlayerLuminiscence(Index As Integer) As Integer
        If IsPlaying(Index) = False Then Return Nothing

        Dim tempGet As Integer = Nothing, i As Integer
        For i = 1 To (Equipment.count - 1)
            If GetPlayerEquip(Index, i).num > 0 Then
                tempGet += Item(GetPlayerEquip(Index, i).num).Int(0)
            End If
        Next
        Return tempGet

    End Function

    Public Sub RunLauncher()
        ' Starts Launcher.exe from the application folder with ClientData.AppName as its argument.
        ' A missing file does nothing, and an exception while starting shows the launcher download
        ' message.
        Dim appPath = Path.Combine(GetAppPath(), "Launcher.exe")

        Try
            If FileExist(appPath) Then
                Process.Start(appPath, ClientData.AppName)
            End If
        Catch ex As Exception
            MsgBox(GetText(Lang.error_NeedDownloadLauncher, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' Matches against blocklist entries 0 to PLAYER_BLOCKLIST_LIMIT, ignoring case and skipping
    ''' empty entries; a Nothing or empty name is never blocked. With logMessage set, the blocked
    ''' notice goes through CheckLogMsg, so it is not repeated while it is still among the recent
    ''' log lines.
    ''' </summary>
    Public Function IsPlayerBlocked(playerName As String, Optional logMessage As Boolean = True) As Boolean
        If String.IsNullOrEmpty(playerName) Then Return False

        For i As Integer = 0 To PLAYER_BLOCKLIST_LIMIT
            If Not String.IsNullOrEmpty(PlayerBlocklist(i)) Then
                If playerName.ToLower = PlayerBlocklist(i).ToLower Then
                    If logMessage Then
                        CheckLogMsg(GetText(542, Nothing), getColor.Red)
                    End If
                    Return True 'blocked
                End If
            End If
        Next i
        Return False 'not blocked
    End Function

    ''' <summary>
    ''' Leaves at once when either tileset index is beyond the loaded tileset count. Otherwise
    ''' tileset A is reloaded when positive, and a chat line reports the result. ReloadingTiles is
    ''' cleared on every path, including after an exception.
    ''' </summary>
    Public Sub ReloadTileLogic()
        Try
            If Map.tileA > GraphicFiles(MyTexture.Tileset).Max Or Map.tileB > GraphicFiles(MyTexture.Tileset).Max Then
                ReloadingTiles = False
                Exit Sub
            End If
            If (Map.tileA > 0) Then LoadAllTiles(Map.tileA)
            If Map.tileB > 0 Then patotest = 1

            ReloadingTiles = False
            AddText("Tilesets reloaded!", dfColor, Nothing, False, 0)

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
            AddText("Tilesets cannot be reloaded!", dfColor, Nothing, False, 0)

        End Try
        ReloadingTiles = False
    End Sub

    ''' <summary>
    ''' Only slots 1 to 3 are cleared; slot 0 and higher numbers are ignored. Assigning Nothing
    ''' resets the whole entry, so the name and the Equip, CashEquip and Invisible arrays are
    ''' recreated with the shapes InitRedim gives them.
    ''' </summary>
    Public Sub ClearChar(CharNum As Byte)
        If CharNum = 0 Or CharNum > 3 Then Exit Sub
        CharData(CharNum) = Nothing
        CharData(CharNum).Name = ""
        ReDim CharData(CharNum).Equip(16)
        ReDim CharData(CharNum).CashEquip(12)
        ReDim CharData(CharNum).Invisible(12)
    End Sub


    ''' <summary>
    ''' Checks whether an item may go into the bank, a player store or a trade. A stackable amount
    ''' must be 1 to 2000 for every window, including windows not listed below, so 2500 of a
    ''' stackable item is always refused. The bank refuses BindType 1. The player store refuses
    ''' while the player is busy, a stack outside GetMaxPlayerStoreStack, and BindType 1 or 3. Trade
    ''' refuses BindType 1 or 3, and any other window accepts.
    ''' </summary>
    Public Function CanShareItem(guiNum As UIEnum, itemId As UShort, itemVal As Long) As Boolean

        If Item(itemId).Stackable Then
            'Stackable
            If itemVal <= 0 Or itemVal > 2000 Then
                Return False
            End If
        End If

        Select Case guiNum
            Case UIEnum.BANK
                If Item(itemId).BindType = 1 Then
                    Return False
                End If
            Case UIEnum.PLAYERSTORE
                If IsPlayerBusy(True) Then
                    Return False
                End If
                If Item(itemId).Stackable Then
                    If NotValid(itemVal, GetMaxPlayerStoreStack) Then
                        Return False
                    End If
                End If
                If Item(itemId).BindType = 1 Or Item(itemId).BindType = 3 Then
                    Return False
                End If
            Case UIEnum.TRADE
                If Item(itemId).BindType = 1 Or Item(itemId).BindType = 3 Then
                    Return False
                End If

            Case Else
                Return True
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Ends the session and returns to home menu screen 9. InGame is cleared first, and the quest
    ''' log options are saved before their data is reset. Per-player arrays are recreated, most with
    ''' the bounds InitRedim uses. Windows, chat, logs, tutorial, party and store state are then
    ''' reset.
    ''' </summary>
    Public Sub PlayerLogOut()
        InGame = False

        saveOptionsQuestLog(False)

        RankTab = 0
        RankSubTab = 0
        PlayerWhisper = ""
        MoveChat = 0
        charDialogue = ""
        StopAllSound()
        DestroyMusic()
        PlayMusic("bgm_darkstory.ASM", 0.25F)
        SpellBuffer = 0
        SpellBufferTimer = 0
        SpellCasting = False
        SpellToCast = 0
        CanMoveNow = True
        ServerTimer = 0
        ShowTrackTip = True
        ' Runs while the spells and hotbar are still loaded, because step 10 reads them;
        ' ClearCPlayer resets the hotbar only further down.
        ClearTutorial()
        ChoiceSelected = False
        UI_Help.Scroll = 0
        HelpSelected = 0
        DisableMonsterCatchTutorial = False
        AnimationIndex = 0

        For i = 0 To 255
            ClearAnimInstance(CUShort(i))
        Next

        ' Logged before the player table is cleared below, while Player(MyIndex) still holds the
        ' name.
        AddTextToFile(String.Format("{0} Played time: {1}", Player(MyIndex).GetName, GameTime), "\logs\players.txt")

        ClearPlayerCache()

        For i = 1 To MAX_PLAYERS
            ClearPlayer(CUShort(i))
        Next

        For i = 1 To 3
            ClearChar(CByte(i))
        Next

        ReDim PlayerWear((Equipment.count - 1))

        ' Player Awards
        ReDim PlayerAwards(MAX_AWARD_INTERFACE - 1)

        ' Player Vars
        ReDim PlayerVars(MAX_PLAYER_VARIABLE)

        ' Player Combo
        ReDim PlayerCombo(MAX_PLAYER_COMBO)

        ReDim PlayerQuest(MAX_QUESTS)

        ' Player Card
        ReDim PlayerCards(MAX_CARDS)

        ' Player Craft
        ReDim PlayerCraft(MAX_CRAFTING)

        ' Player Elements to Mage
        ReDim PlayerElement(Elements.Count - 1)

        ' Player Solar
        ReDim PlayerSolar(MaxPlayerSolar)

        ' Player Cash Item
        ReDim PlayerCashInv(400)

        PlayerMagicShield = Nothing

        ' Player Inventory
        ReDim PlayerInv(MAX_INV)
        For i = 1 To MAX_INV
            ReDim PlayerInv(i).enhancement.upgrade(MAX_ENHANCE - 1)
        Next

        ' Player Buffs
        ReDim PlayerBuffs(MAX_BUFFS - 1)

        'BLOCKLIST
        ReDim PlayerBlocklist(PLAYER_BLOCKLIST_LIMIT)
        ReDim PlayerCalaveras(MySkulls.Bronze)
        ReDim PlayerMaster(MAX_MASTERIES - 1)
        'PlayerEmojis
        ReDim PlayerEmoji(MAX_EMOJIS - 1)
        PlayerStars = 0
        PlayerStarsCount = 0
        PlayerMole.splSlot = 0

        ClearCPlayer()

        For i = 0 To MAX_EMOJISHEET
            Emoticons(i).Unlocked = False
        Next

        ' SpellCD gets 43 entries, 0 to 42.
        ReDim SpellCD(42)

        Try
            ' Walks list positions from the last down to 0, so removing an entry leaves the
            ' positions still to visit unchanged. Any exception is swallowed so that logout
            ' continues.
            For i = (GUIWindowIndex - 1) To 0 Step -1
                If IsNothing(UIList) Then
                    Exit For
                End If
                If UIList.Count > 0 And GUIWindow(UIList(CInt(i))).Visible Then
                    RemoveWindowList(CByte(i))
                End If
            Next i
        Catch
        End Try

        ClearChat()

        For i = 1 To 255
            ClearChatBubble(i, False)
        Next

        RightLog_HighIndex = 0

        ' Reset the high index
        MapNpc_HighIndex = 0
        MapItems_HighIndex = 0
        chatBubbleIndex = 0

        ' Restore Logs
        For i = 0 To MAX_LOGMSG
            ClearLogMsg(i)
        Next i
        LogMsg_HighIndex = 0

        ' Restore Right Logs
        For i = 0 To 4
            ClearRightLog(CByte(i))
        Next i
        RightLog_HighIndex = 0

        CraftPage = 1
        AwardPage = 1
        CardPage = 1
        BankPage = 1
        CraftingSelectedIndex = 0
        QuestSelectedIndex = 0
        UI_Buddies.Scroll = 0
        CardScroll = 0
        UI_QuestBook.Scroll = 0
        UI_Chat.Scroll = 1
        OnChat = False
        UnicodeText = ""
        sDialogue = Nothing
        StunDuration = 0
        StopDuration = False
        CastNow = False
        MyTarget = 0
        MyTargetType = 0
        canDrill = True
        getDrillOn = False
        drillDepth = 0
        Selected = 0
        SaveSelected = False
        ' Resets the hunter data and reallocates its four arrows, as InitRedim does for the whole
        ' of PlayerClasses.
        PlayerClasses.Hunter = Nothing
        ReDim PlayerClasses.Hunter.Arrow(3)
        PlayerClasses.Mage.ElementCount = 0
        QuestLog = Nothing
        StepTiles = 0
        StepMiles = 0
        QuestTabSelected = 1
        AvailableQuests = Nothing
        ' AvailableQuests ends as a one-entry array, not Nothing.
        ReDim AvailableQuests(0)
        CashShopPopUpType = 0
        IsAdjustingKey = False
        enhanceSlot = 0

        ClearMap()

        Buttons(33).state = 2
        Buttons(34).state = 0
        NewCharacterSpell = False
        DemoWin = False

        'ACHIEVEMENT
        PlayerMaxAwards = 0
        'CARD
        CardSelectedIndex = 1
        'SIGNAL

        signalAchievement = False
        signalCard = False
        signalCraft = False
        signalMaster = False
        signalParty = False
        UI_QuestBook.Signal = False
        signalSkill = False
        signalChatCombat = False
        UI_Buddies.Signal = False

        signalChatParty = False
        signalChatTrade = False
        signalChatWhisper = False

        'CONTENTGUIDE
        ContentGuideSelectedIndex = 0
        ContentGuideScroll = 0
        ContentGuideCategorySelectedIndex = 0
        ContentGuideCategoryScroll = 0

        ' Close the rank
        GUIAction(UIEnum.RANK, True, False)
        ' close newspaper
        GUIWindow(UIEnum.NEWSPAPER).Visible = False

        GameTime = 0

        'Close Currency
        UI_Currency.Close()

        dialogueIndex = 0

        MyTradeStatus = False
        TargetTradeStatus = False

        CPlayer.buffs.Clear()

        showMiniMap = True

        ShowEmojis = False
        FishingActive = False

        ExpPerMinute = 0
        ExpPerMinuteActive = False
        ExpPerMinuteTimer = 0

        ' Joystick buttons 0 to 63 and favourite award flags 0 to 255 are cleared.
        For i = 0 To 63
            JoystickButton(i) = False
        Next

        For i = 0 To 255
            PlayerFavAwards(i) = False
        Next

        ClearParty()
        ClearPlayerStore(0)
        PlayerStoreCount = 0

        fadeOut = True
        MenuGUIs = 9
    End Sub

    ''' <summary>
    ''' Maps stat codes 1 to 5 to endurance, strength, spirit, agility and intelligence; any other
    ''' code returns the Stats value 0.
    ''' </summary>
    Public Function GetStatType(Num As Byte) As Stats
        Select Case Num
            Case 1
                Return Stats.endurance
            Case 2
                Return Stats.strength
            Case 3
                Return Stats.spirit
            Case 4
                Return Stats.agility
            Case 5
                Return Stats.intelligence
            Case Else
                Return 0
        End Select
    End Function


    Public Function IsValidURL(address As String)
        Dim myRegex As New [String]("http(s)?://([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?")
        Return System.Text.RegularExpressions.Regex.IsMatch(address, myRegex)

    End Function

    Public Function GetNewEnumName(Of T)(index As UShort) As String
        ' Returns the member name for index in T, or Nothing when no member has that value.
        Return [Enum].GetName(GetType(T), index)
    End Function

    ''' <summary>
    ''' Returns the number of distinct values minus one (a second name for a value is not counted).
    ''' This equals the highest value only when the values run 0, 1, 2 without gaps, which the ReDim
    ''' calls that use it rely on.
    ''' </summary>
    Public Function GetEnumMax(Of T)() As Integer
        Return [Enum].GetValues(GetType(T)).Cast(Of Object)().Distinct().Count() - 1
    End Function

    Public Function GetEnumName(IndexOf As Integer, Type As Type) As String
        ' Performs the same lookup with the enum type passed at run time; a Type that is not an
        ' enum makes GetName throw ArgumentException.
        Return [Enum].GetName(Type, IndexOf)
    End Function

    Public Function GetKeycodeName(hotbarKeyType As HotbarKeys)
        ' Looks up a hotkey's display name in the NAMES section of the KeyCode.ini data file,
        ' keyed by the key code. Str puts a leading space before a non-negative number, so code 65
        ' becomes the key " 65". The trimmed value is returned as Object.
        Dim sPath = String.Format("{0}{1}", GetAppPath(), "\data files\KeyCode.ini")
        Return Trim(ReadINI(sPath, "NAMES", Str(PlayerHotkeys(hotbarKeyType).KeyCode)))
    End Function
#End Region
#End Region
End Module
