''' <summary>
''' Supplies localized text for the client: it reads per-language message tables and quest dialogue
''' from binary .lang files into Language and QuestTalk, and answers lookups by numeric ID, filling
''' numbered placeholders with caller values. The Options.Lang string drives every choice: "ES"
''' selects Spanish, and any other value reads English, falling back to Spanish where an English
''' entry is empty or a placeholder. Name helpers for spells, resources and achievements choose
''' between ESName and Name by the same rule. Button and split-string helpers pick a segment by
''' MyLanguage index and translate known Spanish labels to English. Load_FileLanguage must have
''' filled Language before GetText can return text, and both save routines write the exact layout
''' their loaders read.
''' </summary>
Friend Module modLanguage
    ''' <summary>
    ''' These values double as indexes: the load and save loops map 0, 1 and 2 to the espanol,
    ''' english and portuguese folders, and GetButtonName and GetTranslatedText use ES (0) and EN
    ''' (1) to pick the first or second segment of a split string.
    ''' </summary>
    Enum MyLanguage
        ES = 0
        EN = 1
        PT = 2

        ''' <summary>
        ''' Count follows PT, so it is 3, the number of languages. The file loops in this module
        ''' stop at PT rather than at Count.
        ''' </summary>
        Count
        ''' <summary>
        ''' lang_spanish comes after Count, so it does not shift Count's value; it shares the value
        ''' 0 with ES.
        ''' </summary>
        lang_spanish = ES
    End Enum

    ''' <summary>
    ''' Message identifiers as plain integers. A member without an explicit value is one more than
    ''' the member before it, so sEquipItem is 0, sCannotEquipItem is 1, and so on down the list,
    ''' inside the 0 to 1000 range that GetText accepts.
    ''' </summary>
    Enum Lang
        ''' <summary>
        ''' At -1, Custom sits below the range GetText accepts, so passing it to GetText yields
        ''' Nothing rather than a table entry.
        ''' </summary>
        Custom = -1
        sEquipItem
        sCannotEquipItem
        gDefenseStatInfo
        gAttackStatInfo
        gShopBuyThisFor
        shop_NotUnlocked
        newspaper_BronzeDay
        spell_OutOfRange
        chat_TooFast
        gPlayerBuyThisFor
        name_Guide
        questList
        newspaper_LucasDay
        chat_RequireLevel
        gHowToClass
        quest_ReachTask
        gHowToStats
        gSpellCooldown
        gSpellCastWalk
        gSpellTarget
        gSpellVitalRequired
        gArrowNeed
        gNotManaPoints
        ''' <summary>
        ''' The trailing numbers on some members record their computed value. Counting from
        ''' sEquipItem at 0, gInventoryFull lands on 23 and gShopNotEnough on 24. Inserting or
        ''' removing a member above shifts every later value by one.
        ''' </summary>
        gInventoryFull ' 23
        gShopNotEnough '24
        gGetExperience
        gGetCalaveras
        gGetItem
        gGetItemValue
        gRecipeRequire
        gAttackStat
        gDefenseStat '31
        stat_Spirit
        AgilityStat
        gIntelligenceStat
        SpiritStatInfo
        AgilityStatInfo
        gIntelligenceStatInfo
        gRecommended
        gSecondary
        EquipWeapon
        SellItem
        BuyItem
        ShopDoesntWant
        AdjustKey
        AdjustKeyCannot
        item_NotForYourClass
        quest_GoTalk
        quest_GoCraft
        quest_GoGather
        QuestGoSlay
        QuestGoTrain
        QuestGoSpell
        QuestGoDrill
        QuestGoUseItem
        QuestGoGetCard
        QuestGoWalk
        QuestGoMap
        QuestGoUse
        Level
        shop_NoValue '60
        ChooseElement
        questTipSpell
        recipeAlready
        recipeMissIngredient
        notInAParty
        quest_InvestigationType
        playerKilledBy '67
        playerLostExp
        questOwner
        questObjetive
        questProgress
        questLocalization
        quest_UnderDevelopment
        questUnavailable
        questReward
        questDetails
        questGoBuy
        questGoSell
        titleInventory
        titleConfig
        titleParty
        titleSelectChar
        titleMonsterBook
        titleRecipe
        titleHelp
        titleCharacter
        titleRegister
        titleKeyConfig
        titleElement
        titleAward
        titleSpell
        titleQuestBook
        titleCombo
        titleWorldmap
        optMusic
        optSound
        optDebug
        optFullscreen
        optVSync
        optJoystick
        optKeyboard
        optSize
        optEmoticonSize
        titleCashInventory
        playerStunned
        itemStatRequired
        itemLevelRequired
        drillCannotHere '108
        titleEquipment
        playerWasDied
        killWaitSec
        killRespawn
        invitationSent
        party_IsFull
        party_YouAreNotLeader
        titlePartyInvitation
        party_PlayerInviteYou
        party_PlayerDeclined
        party_YouDeclined
        itemCheckEquip
        itemCheckUnequip
        resourceWrongTool
        titlePlayerInfo
        resourceNeedATool
        playerInfoStats
        playerInfoAwards
        titleBug
        invalidTarget
        playerNotSameMap
        honorRequireLevel
        honorWaitSec
        questIsCompleted
        questIsInProgress
        titleEscapeMenu
        honorPlayerTake
        honorPlayerGive
        honorYouGive
        honorYouTake
        playerCannotRespawn
        inventoryHelpOne
        inventoryHelpTwo
        InventoryHelpThree
        itemDescNotBonus
        itemDescNotElemental
        itemDescSpeed
        itemDescCritical
        itemDescLuminosity
        itemDescNotStatBonus
        playerNotOnline
        buddiesAlreadyAdded
        buddiesAlreadyOnHisList
        buddiesIsFull
        buddiesTargetIsFull
        playerIsBusy
        buddiesPlayerDecline
        buddiesYouDecline
        titleBuddiesInvitation
        buddiesPlayerInviteYou
        titleBuddies
        buddiesPlayerAccept
        buddiesYouAccept
        buddiesIsOnline
        bankIsFull
        alertClassNotAvailable
        alertNameAtLeast
        alertNameInvalid
        alertCharExist
        alertClassNotSelected
        alertCantUseBody
        alertCantUseHair
        alertCantUseTint
        alertNameIsUsed
        questGiveTo
        questGoLevel
        questCraftTo
        questGoHunt
        backgroundClose '177
        menuLoading
        questGoEvent
        logQuestNew
        logQuestComplete
        logTaskComplete
        logRecipeNew
        logCardNew
        logElementNew 'Tutorial
        logAwardUnlock
        logSkillNew
        titleCashShopPreview '188
        titleCashShopWish
        titleCashShopCoupon
        couponEscape
        couponWrong
        couponWait
        couponInvalid
        couponCompleted
        couponAlready
        titleCouponReply
        titleCashShopBuy
        couponWannaBuy
        couponInstructions
        titleLogin
        title_ContentGuide
        server_QuestMsgResearch
        help_Skulls
        help_WorldMap
        favAwardAlready '206
        favAwardUncompleted
        favAwardFull
        favAwardAddFavorite
        favAwardDelFavorite
        alertServerLost
        optLanguages
        optResolution
        currencyDrop
        currencyBuy
        currencySell
        currencyDeposit
        currencyWithdraw
        currencyCalaveras
        questLogCraft
        questTipSell
        questNeedLevel
        questNeedQuest
        questTipLevel
        fishingNeedBait 'Tutorial 225
        serverPlayerJoin
        serverPlayerLeft 'Tutorial
        questInventoryFull
        questTipFishing
        questTipTraining 'Tutorial
        titleMiniGames '231
        minigamesTitleEvent
        minigamesTitlePlayer
        minigamesKrobiDesc
        minigamesHalloweenDesc
        minigamesPvpDesc
        nameKrobiIsland
        nameHalloweenTower
        nameBattleRoom
        questTipCatch
        logMasterNew
        titleMaster
        titleElements
        comboSave
        menuUsername
        menuPassword
        menuSaveID
        QuestLogUse
        QuestLogCard
        QuestLogKill
        QuestLogFish
        QuestLogCatch
        Online
        Offline
        Friends
        titleURL
        conditionIncorrectCode
        register_Username
        register_Email
        register_Password
        register_Repeat
        register_Captcha
        menu_Copyright
        newchar_Name
        newChar_Appearance
        newChar_Info
        event_ChestOpen
        quest_TipKill
        item_Sword
        item_Bow
        item_Staff
        item_Dagger
        title_Shop
        title_Barber
        player_TakeItem
        server_AlreadyBuff
        game_WrongWay 'Tutorial
        partyquest_Halloween1 'Tutorial
        menu_Clue
        partyquest_Halloween2
        partyquest_Halloween3
        partyquest_Halloween4 'Tutorial 282
        chat_SpamNotAllowed
        server_FunctionNotAvailable
        player_LevelUp
        title_Pins
        game_PinUnlocked
        game_PinAlready
        game_PinName
        server_PinUnlocked
        server_PinEquip
        game_PinDoesntHave
        coupon_PromotionAlready
        game_CutGrass
        game_UsePickaxe 'Tutorial
        game_UseFishing
        game_StoryQuest 'Tutorial
        server_FreeSkulls 'Tutorial
        game_UseWoodcut
        event_LevelRequired
        event_LeaderRequiredToStart
        event_PartyExceeded
        event_AliveRequired
        event_PlayerNotInMap
        event_NeedParty
        event_SomeoneIn
        event_LeaderRequiredToEnd
        welcome_PlayersConnected
        title_Forge '309
        forge_MissingMaterials
        forge_Congratulations
        shop_Forge
        server_DayTime
        server_NightTime
        insect_Caught
        insect_Freed
        insect_InventoryLiberated
        spell_Damage
        spell_Defense
        spell_RegenMP
        spell_HealHP
        spell_HealMP
        spell_Projectil
        spell_Excavation 'Tutorial
        spell_Buff
        spell_Debuff
        spell_Warp
        server_WorldBless
        item_NotForYourSex 'Tutorial
        item_AlreadyPolyphorm
        item_HolyRainAlreadyActive
        settings_WindowsCursor 'Tutorial
        settings_CaptureQuality
        settings_Enable
        settings_Disable
        settings_High
        settings_Low
        quest_Type 'Tutorial
        quest_Status
        quest_TipDrill
        quest_TipWalk
        quest_TipTalk
        quest_TypeGive
        quest_TypeReach
        quest_TypeWalk
        quest_TypeTalk
        quest_TypeLevel
        quest_TypeCraft
        quest_TypeSpell
        quest_TypeDrill
        quest_TypePartyLevel
        quest_TypeCard
        quest_TypeUseItem 'Tutorial
        quest_TypeInteract
        quest_TypeFish
        quest_TypeCatch
        quest_TypeInvestigate
        quest_TypeForge
        player_KillBoss
        class_KnightInfo
        class_MageInfo
        class_HunterInfo
        class_DruidInfo
        class_StalkerInfo
        class_NecromancerInfo
        game_Time
        party_GetExperience
        title_TradeRequest
        title_TradePlayerRequestYou
        trade_YouAcceptTargetRequest
        trade_TargetAcceptYourRequest
        trade_Completed
        trade_InventoryFull
        trade_YouDeclineTrade
        trade_TargetDeclineTrade
        trade_NotEnoughSkulls
        invite_NoInvitation
        trade_TargetInviteYou
        trade_YouInviteTarget
        trade_AlreadyOfferedItem
        title_Trade
        party_PlayerAlreadyInParty
        party_PlayerJoinParty
        party_StartedNewParty
        party_LevelUp
        craft_RequireItem 'Tutorial
        craft_RequireItemValue
        card_UnlockNewCard
        quest_ReqInvSlot
        quest_ReqItemToStart
        quest_ReqItemToComplete
        quest_YouAcceptTrade
        quest_TargetAcceptTrade
        trade_YouAlreadyAccepted
        day_Monday
        day_Tuesday
        day_Wednesday
        day_Thursday
        day_Friday
        day_Saturday
        day_Sunday
        day_Today
        keyboard_Help 'Tutorial
        title_MasterSkill
        log_SkillMastery
        spell_AlreadyMastery
        spell_NotLearned
        server_YouNeedMonsterCard
        server_YouNeedAP
        spell_NeedTheThreeStars
        title_DailyCheck
        dailycheck_DateToDate
        game_OutdatedClient 'Tutorial
        party_ShareItems 'Tutorial
        game_ServerOffline
        server_PlayerLeftMod
        menu_OldPassword
        title_PasswordReset
        player_YourBarIsFull
        player_FillTheBarToDig
        server_ItemNotMeetReq
        server_CannotEquipTwoHandWeapon
        server_CannotEquipAShield
        server_CannotEquipOverall
        server_CannotEquipPants
        worldmap_LocationUnavailable 'Tutorial
        server_TermsOfService
        server_YouHaveBeenDisconnected
        server_ReadTermsOfService
        server_MinLength
        server_MaxLength
        server_InvalidInfo
        chat_PressEnter 'Tutoiral
        report_Player
        report_Desc
        report_ReasonNotDefined
        report_Successful
        currency_Trade
        title_Joystick
        player_Esia
        character_Points
        player_LeftToRespawn 'Tutorial
        newspaper_News 'Tutorial
        newspaper_Update
        GUI_NEWSPAPER_PLAYERS
        GUI_NEWSPAPER_TODAY
        GUI_NEWSPAPER_TITLE
        GUI_NEWSPAPER_DAILY
        newspaper_Check
        newspaper_ArtBy
        newspaper_EndDate
        newspaper_Announcement
        newspaper_Weekly
        newspaper_Server
        how_PlayerInformation 'Tutorial
        how_TurnAround 'Tutorial
        how_Skulls 'Tutorial
        how_WorldMap 'Tutorial
        megaphone_Item 'Tutorial 459
        title_Megaphone
        dailycheck_AlreadyChecked
        enhancement_Successfully
        url_GoTo
        game_OutdatedRevision 'Tutorial 464
        explore_Npc
        explore_Map
        info_Damage
        info_MagicDamage
        info_RangeDamage
        info_Critical
        info_Defense
        info_MagicDefense
        info_RangeDefense
        info_Speed
        cashshop_NotAvailable
        GUI_TITLE_PHYSICDMG
        GUI_TITLE_MAGICDMG
        GUI_TITLE_RANGEDMG
        title_CriticalDamage
        title_PhysicDefense 'Tutorial
        title_MagicDefense 'Tutorial
        title_RangeDefense 'Tutorial
        title_Speed 'Tutorial
        currency_InvalidAmount
        inventory_MissItem
        shop_MissItem 'Tutorial
        title_Bank
        error_ShuttingDown
        error_AccountNotExist
        error_IncorrectPassword ' Tutorial 490
        error_MultipleAccounts
        newspaper_CommingSoon
        newspaper_SocialMedia
        cashshop_Free
        achievement_Add
        achievement_Del
        cashinv_Font
        minimap_Day
        minimap_Night
        spelldesc_Target ' Tutorial 500
        spelldesc_Cooldown
        npc_ShamiDialogue 'Tutorial
        name_Level 'Tutorial
        quest_Requirement 'Tutorial
        quest_AllClasses 'Tutorial
        tutorial_HowToShop 'Tutorial
        class_CantLeave 'Tutorial
        quest_LogCompleted 'Tutorial 508
        craft_LevelRequire 'Tutorial
        tutorial_HowToPotion ' 510
        tutorial_HowToTravel
        quest_TipSpell
        tutorial_HowToNewSkill
        quest_Available
        coupon_Successful
        cashshop_Hot
        settings_PlayerName
        event_LevelRequirement 'Tutorial
        title_Information
        dojo_ContinueTrying
        dojo_YouHasBeenPromoted
        dojo_PlayerHasBeenPromoted
        dojo_IsFull
        event_HappyHalloween
        worldboss_Summon
        card_NpcRewards 'Tutorial
        item_Slots 'Tutorial
        profession_Digging 'Tutorial
        profession_Mining
        profession_TreeCutting 'Tutorial
        profession_Fishing
        title_FishList
        title_Profession 'Tutorial
        prf_TimesPlayed
        quest_FindLocation 'Tutorial
        log_ProfessionLevelUp
        log_ProfessionExp
        quest_TipForge
        quest_TipInvestigate
        quest_TipBuy
        quest_TipMannequin
        server_BlockedTarget 'Tutorial
        menu_DelChar
        opt_Cooldown
        currency_TradeSkulls
        currency_Stat
        server_MoleHPEmpty 'Tutorial
        title_HP 'Tutorial
        title_MP 'Tutorial
        info_HP 'Tutorial
        info_MP 'Tutorial
        title_Luminiscence 'Tutorial 552
        info_Luminiscence 'Tutorial
        title_DodgeChance 'Tutorial
        info_DodgeChance 'Tutorial
        title_Account 'Tutorial
        title_GetUsername 'Tutorial
        title_ResetPassword 'Tutorial
        error_YouHavenFilled 'Tutorial
        error_InvalidCaptcha 'Tutorial 560
        error_NotSamePassword 'Tutorial
        error_InvalidEmail 'Tutorial
        error_AccountInUse 'Tutorial
        server_PasswordChangeSuccessfully 'Tutorial
        newspaper_FestivalDay 'Tutorial
        newspaper_DiggingDay 'Tutorial
        newspaper_TopPlayers 'Tutorial
        newspaper_TopPlayersDesc 'Tutorial
        newspaper_LatestAdventurer 'Tutorial
        newspaper_LatestAdventurerDesc 'Tutorial
        title_KeySetting 'Tutorial 571
        keysetting_Description 'Tutorial
        keysetting_ClassicDesc 'Tutorial
        keysetting_NewDesc 'Tutorial
        keysetting_Classic 'Tutorial
        keysetting_New 'Tutorial
        server_ModExp 'Tutorial
        server_ModDrop 'Tutorial
        server_ModDig 'Tutorial
        server_ModDamage 'Tutorial
        server_ModHeal 'Tutorial 581
        server_ModJunk 'Tutorial
        server_ModLostExp 'Tutorial
        server_ModParty 'Tutorial
        server_ModProfession 'Tutorial
        server_ModCardDrop 'Tutorial
        server_ShutdownMin 'Tutorial
        server_ShutdownSec 'Tutorial
        server_PasswordResetSuccessfully 'Tutorial
        server_GetUsernameSuccessfully 'Tutorial
        server_AlreadySentRequest 'Tutorial
        server_RequestBusy 'Tutorial 592
        minigames_SpeedTest 'Tutorial
        server_CannotSpawnMob 'Tutorial
        server_GhostCannotEquip 'Tutorial
        server_UseProjectilSkin 'Tutorial
        server_UnlockSlot 'Tutorial
        server_AlreadyUnlockedSlot 'Tutorial
        server_AddedEmoji 'Tutorial
        server_AlreadyAddedEmoji 'Tutorial
        title_HolyRainOwner 'Tutorial
        server_BanPlayer 'Tutorial 602
        server_FarAwayWarp ' Tutorial
        ui_ComboDesc
        ui_ElementDesc
        ui_ArrowDesc
        ui_MasterDesc
        ui_elementstat
        ui_deck
        ui_special
        ui_trap
        title_projectiles
        ui_alreadybought
        ui_towhisper
        ui_fromwhisper
        ui_whisperalert
        ui_block
        ui_unblock
        ui_active
        ui_devicenotconnected
        ui_joystickdesc
        ui_screenshottaken
        ui_learnelement
        blocklist_maxlimit
        blocklist_delfrombuddies
        blocklist_alreadyblocked
        blocklist_noinyourlist
        quest_rewardtakeitem
        command_invalid
        server_notenoughstats
        how_fishing
        how_mining
        how_woodcutting
        how_enhancement
        how_masteryskill
        how_achievementpoints
        how_emojis
        title_AP
        ui_enhancementstone
        spell_cantride
        quest_startitemreq
        ui_agimage
        server_cantcastspell
        ui_DuelArena
        title_worldboss
        ui_cannotcreateparty
        ui_cannotjoinwithparty
        ui_cannotinvitetoparty
        spell_cannotunequipweapon
        spell_cannotstackbuff
        setting_exppercentage
        setting_badwords
        tip_botsnotallowed
        tip_joindiscord
        tip_visitwebsite
        tip_steamreview
        gamecard_description
        title_gamecard
        premium_steamfailed
        premium_steamcompleted
        premium_steamqueuefull
        premium_steamnotinitialized
        title_BotsNotAllowed
        name_TermsOfService
        error_notintrade
        title_TravelingEsia
        tip_TravelingEsia
        spell_Mount
        spell_Magnet
        spell_Trap
        spell_Activation
        spell_None
        spell_Single
        spell_Self
        spell_Range
        mastery_AvailableSkills
        server_QuestExp
        name_GameMaster
        server_CaughtBug
        game_RangeExceeded
        game_DragDigSkill
        game_MasteryLevel
        server_PlayerNoLostExp
        server_PlayerAmberNoLostExp
        game_NotEnoughMasteryCount
        game_AvailableDuringMonth
        server_YouCannotJoinParty
        game_ExperienceOf
        error_NoInternetConnection
        title_DoubleClickToChange
        currency_SalePrice
        playerstore_RemoveItem
        playerstore_AddItem
        playerstore_PlayerBoughtItem
        currency_WantToSell
        playerstore_CannotOpenStore
        playerstore_CannotOpenStoreHere
        playerstore_OpenStore
        playerstore_CloseStore
        party_BecomeLeader
        party_PlayerLeft
        party_Disbanded
        party_InsidePQ
        server_ModDefense
        buddies_HaveNoFriends
        log_CraftItem
        profession_Exploring
        profession_Trade
        coupon_expirationdate
        quest_tipDigItem
        tag_GoodMorning
        tag_GoodNight
        tag_Child
        tag_Daughter
        cur_Enhancement
        prf_Value
        prf_Modificator
        prf_MoleHP
        tTim_Minutes
        tTim_Hours
        tCur_Crafting
        LOG_EQUIP_DISMOUNT
        LOG_EQUIP_DISMOUNTSKIN
        tSvr_AccountAlreadyConnected
        tSvr_AccountNotWorking
        tSvr_CannotAccessBan
        tSvr_LoginRequestExceeded
        tSvr_UnderMaintenance
        srvPatreonClaim
        LOG_TRADE_CANNOTHERE
        GUI_DUNGEON_TITLE
        LOG_SKILL_ALREADY
        LOG_SKILL_LEARN
        LOG_KEY_ADD
        LOG_KEY_ALREADY
        GUI_ATTRIBUTE_DODGE
        GUI_ATTRIBUTE_SKULL
        GUI_ATTRIBUTE_BRONZESKULL
        GUI_ATTRIBUTE_EXPPENALTY
        GUI_SELECTFRIEND_TITLE
        LOG_SELECTEDFRIEND_YOUMUSTSELECT
        LOG_SELECTFRIEND_PLAYER
        LOG_SELECTFRIEND_TARGET
        LOG_SELECTFRIEND_TARGETFAIL
        LOG_MOLE_THEREISNOTHINGHERE

        ''' <summary>
        ''' The blank line above does not break the count. LOG_MOLE_THEREISNOTHINGHERE is 745,
        ''' GUI_CALENDAR_JANUARY continues at 746, and GUI_CALENDAR_DECEMBER reaches 757.
        ''' </summary>
        GUI_CALENDAR_JANUARY
        GUI_CALENDAR_FEBRUARY
        GUI_CALENDAR_MARCH
        GUI_CALENDAR_APRIL
        GUI_CALENDAR_MAY
        GUI_CALENDAR_JUNE
        GUI_CALENDAR_JULY
        GUI_CALENDAR_AUGUST
        GUI_CALENDAR_SEPTEMBER
        GUI_CALENDAR_OCTOBER
        GUI_CALENDAR_NOVEMBER
        GUI_CALENDAR_DECEMBER
        GUI_ITEMDESC_FOR
        LOG_KEY_HAVENO
        GUI_DIALOGUE_NOTFORYOURCLASS
        Account_IllegalName
        Account_MinLetter
        Account_MaxLetter
        error_NeedDownloadLauncher
        Lvl
        Developer
        Mentor
        LvlNum
        Text_ChatLongerMsg
        FriendChatUnkn
        TextTradeFailText3
        TextPartyTarget
        ChatCmd
        ''' <summary>
        ''' NotEquipped, the last message member, has the value 774.
        ''' </summary>
        NotEquipped

        ''' <summary>
        ''' Count is one past the last message ID (775 here) and is not itself a message.
        ''' </summary>
        Count
    End Enum

    ''' <summary>
    ''' Uses the Spanish spell name when the language is "ES" and ESName is filled, and the English
    ''' Name otherwise. It then cuts out the span from the first "(" through the first ")". Example:
    ''' "Fireball (Lv2)" gives P = 10 and Q = 14, so Remove(9, 5) leaves "Fireball " with its
    ''' trailing space kept.
    ''' </summary>
    Function GetSpellName(spellNum As Integer) As String
        Dim Text As String

        Dim P As Integer, Q As Integer

        Select Case modTypes.Options.Lang
            Case "ES"
                ' An empty ESName or the placeholder "Vacio." counts as untranslated. Control then
                ' jumps to the Eng label inside Case Else, so the English name fills in.
                If modTypes.Spell(spellNum).ESName = vbNullString OrElse
                    modTypes.Spell(spellNum).ESName = "Vacio." Then GoTo Eng
                Text = modTypes.Spell(spellNum).ESName
                Exit Select
            Case Else
Eng:
                Text = modTypes.Spell(spellNum).Name
        End Select

        ' InStr is 1-based and returns 0 when the character is absent. P and Q are therefore one
        ' past the string index, and 0 means not found.
        P = InStr(Text, "(")
        Q = InStr(Text, ")")

        ' Both brackets must be present. P - 1 converts to the 0-based index Remove needs, and (Q
        ' - P) + 1 covers both brackets and everything between them.
        If P > 0 And Q > 0 Then Text = Text.Remove(P - 1, (Q - P) + 1)

Send:
        Return Text
    End Function
    ''' <summary>
    ''' Returns Nothing when modGameLogic.NotValid rejects the number against 100. Callers must
    ''' handle Nothing here, whereas GetItemName returns an empty string for a rejected ID.
    ''' </summary>
    Function GetResourceName(resourceNum As Integer) As String

        If modGameLogic.NotValid(resourceNum, 100) Then
            Return Nothing
        End If

        ' Reads the record once into R and uses it for both the Spanish test and the returned
        ' name.
        Dim R As ResourceRec = Resource(resourceNum)


        ' Only "ES" tries the Spanish name. An empty value or "Vacio." sends control to the
        ' English Name, the same test GetSpellName uses.
        If Options.Lang = "ES" Then
            If R.ESName = vbNullString OrElse R.ESName = "Vacio." Then
                GoTo Eng
            End If
            Return R.ESName
        End If
Eng:
        Return R.Name
    End Function
    ''' <summary>
    ''' Item names come only from Name, with no Spanish lookup. An ID rejected by NotValid against
    ''' 2000 yields "". A Points value above 0 appends " +N", so item "Sword" with Points 3 becomes
    ''' "Sword +3", while Points 0 returns "Sword" alone.
    ''' </summary>
    Function GetItemName(itemId As UShort, Optional Points As Byte = 0) As String
        If modGameLogic.NotValid(itemId, 2000) Then Return ""

        Return $"{modTypes.Item(itemId).Name}{IIf(Points > 0, $" +{Points}", "")}"

    End Function
    ''' <summary>
    ''' Applies the same rule to Awards: the Spanish name for "ES" unless it is empty or "Vacio.",
    ''' otherwise the English Name. Num is used directly as the Awards index.
    ''' </summary>
    Function GetAchievementName(Num As Integer) As String
        Select Case Options.Lang
            Case "ES"
                If modTypes.Awards(Num).ESName = vbNullString OrElse
                    modTypes.Awards(Num).ESName = "Vacio." Then GoTo Eng
                Return modTypes.Awards(Num).ESName
            Case Else
Eng:
                Return modTypes.Awards(Num).Name
        End Select

    End Function
    ''' <summary>
    ''' Starts from EN and switches only for "ES". Any other Options.Lang value, including an empty
    ''' one, reports EN.
    ''' </summary>
    Function GetClientLanguage() As MyLanguage
        Dim L As MyLanguage = MyLanguage.EN
        Select Case Options.Lang
            Case "ES"
                L = MyLanguage.ES

        End Select

        Return L
    End Function

    Function GetLanguage(ID As Integer) As MyLanguage
        Dim Lang As MyLanguage

        ' IDs above 1000 go to Spanish before Options.Lang or any table is consulted. GetText
        ' already returns Nothing for such IDs before it calls this.
        If ID > 1000 Then Return MyLanguage.ES

        Select Case Options.Lang
            Case "ES"
                Lang = MyLanguage.ES
            Case Else
                ' Reads the English table directly, so language(EN) must be loaded and ID must
                ' fall within its Text array. GetText wraps the call in Try, which turns a failure
                ' here into Nothing.
                If language(MyLanguage.EN).Text(ID).Message = "I miss it." Or
                    language(MyLanguage.EN).Text(ID).Message = vbNullString Then
                    Lang = MyLanguage.ES
                Else
                    Lang = MyLanguage.EN
                End If

        End Select

        Return Lang
    End Function

    ''' <summary>
    ''' Fills numbered placeholders starting at {1}: Var(0) replaces every "{1}", Var(1) replaces
    ''' every "{2}", and so on. Example: "Got {1} from {2}" with "50" and "Slime" becomes "Got 50
    ''' from Slime". Placeholders with no matching value stay as written, and an empty or Nothing
    ''' Var leaves Text unchanged.
    ''' </summary>
    Public Function ReplaceText(ByVal Text As String, ByVal ParamArray Var() As String) As String
        Try

            If Not IsNothing(Var) Then
                For i = 0 To Var.Length - 1
                    ' Each pass works on the result of the one before. A value that itself
                    ' contains "{2}" is therefore filled by the next pass.
                    Text = (Replace(Text, "{" & i + 1 & "}", Var(i)))
                Next
            End If
            Return Text

        Catch ex As Exception
            ' Any exception during substitution returns Nothing instead of the partly replaced
            ' text, and GetText passes that Nothing on.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns message ID from the chosen language with its placeholders filled. Returns Nothing
    ''' for an ID outside 0 to 1000, an unloaded language or any exception. The values may be of
    ''' any type and are filled in as text.
    ''' </summary>
    Public Function GetText(ID As Integer, ParamArray Var() As Object) As String
        Dim S As String

        Try


            If ID < 0 Or ID > 1000 Then Return Nothing

            ' GetLanguage runs separately for this check and for the read below. Both calls see
            ' the same ID and Options.Lang, so they pick the same table.
            If IsNothing(language(GetLanguage(ID))) Then Return Nothing

            S = language(GetLanguage(ID)).Text(ID).Message

            ' A Nothing Var array is passed on as Nothing, and ReplaceText then skips
            ' substitution. Otherwise each value is converted with CStr, so a number such as 50
            ' arrives as "50".
            S = ReplaceText(S, If(Var Is Nothing, Nothing, Array.ConvertAll(Var, Function(v) CStr(v))))

        Catch ex As Exception
            S = Nothing
        End Try

        Return S
    End Function

    ''' <summary>
    ''' Reads a numeric font prefix placed before the first "|" of a button label. For "3|Aceptar",
    ''' Pos is 2, Remove(1, 8) leaves "3", and 3 is returned. A label with no "|", a non-numeric
    ''' prefix or any exception returns the default 6.
    ''' </summary>
    Function GetButtonFontType(Message As String) As Integer
        Dim Pos As Integer

        Try


            Pos = InStr(Message, "|")
            If Pos > 0 Then
                ' Remove starts at Pos - 1, the 0-based index of "|", and takes Length - Pos + 1
                ' characters: the bar and everything after it.
                Message = Message.Remove(Pos - 1, Message.Length - Pos + 1)

                If IsNumeric(Message) Then Return Convert.ToInt32(Message)
            End If


            Return 6
        Catch ex As Exception
            Return 6
        End Try
    End Function

    ''' <summary>
    ''' Turns a stored button label into display text. It drops an optional prefix up to the first
    ''' "|" and picks a language segment when the label holds commas. For non-Spanish clients it
    ''' then translates known Spanish words to English. Last, a label equal to "Block" becomes
    ''' message 617 or 618.
    ''' </summary>
    Function GetButtonName(Message As String) As String
        Dim Pos As Integer

        'Get the Name after |
        Pos = InStr(Message, "|")
        If Pos > 0 Then
            ' Remove(0, Pos) drops Pos characters, the prefix plus the "|", so "3|Aceptar" becomes
            ' "Aceptar". GetButtonFontType reads the same prefix from the unmodified label.
            Message = Message.Remove(0, Pos)
        End If

        ' For "Aceptar,Accept" the split gives index 0 (ES), "Aceptar", to Spanish clients and
        ' index 1 (EN), "Accept", to every other client. Segments after the second are never
        ' chosen.
        If InStr(Message, ",") > 0 Then Message = Message.Split(","c)(IIf(Options.Lang = "ES", MyLanguage.ES, MyLanguage.EN))

        ' Spanish clients skip every translation and go straight to the "Block" check at Send.
        If Options.Lang = "ES" Then GoTo Send

        ' Replace swaps a Spanish word wherever it appears, so these lines also translate words
        ' inside longer labels. They run in order, so "Cancelar Misión" first becomes "Cancelar
        ' Quest" and then "Cancel Quest".
        Message = Replace(Message, "Misión", "Quest")
        Message = Replace(Message, "Investigación", "Research")
        Message = Replace(Message, "Aceptar", "Accept")
        Message = Replace(Message, "Precio", "Price")
        Message = Replace(Message, "Cancelar", "Cancel")
        Message = Replace(Message, "Juegos", "Games")
        Message = Replace(Message, "Recetas", "Recipes")
        Message = Replace(Message, "Pócimas", "Potions")
        Message = Replace(Message, "Aprender", "Learn")
        Message = Replace(Message, "Tienda", "Shop")
        Message = Replace(Message, "Unirse", "Join")
        Message = Replace(Message, "Participar", "Apply")
        Message = Replace(Message, "Descifrar", "Decipher")
        Message = Replace(Message, "Historia", "Story")
        Message = Replace(Message, "Apostar", "Gamble")
        Message = Replace(Message, "Calvo", "Bald")
        Message = Replace(Message, "Interesante", "Interesting")
        Message = Replace(Message, "Hablar", "Talk")
        Message = Replace(Message, "Luchar", "Fight")
        Message = Replace(Message, "Salir", "Leave")
        Message = Replace(Message, "Tender la cama", "Make the bed")
        Message = Replace(Message, "Continuar", "Continue")
        Message = Replace(Message, "Entrar", "Enter")
        Message = Replace(Message, "Excavar", "Dig")
        Message = Replace(Message, "Comerciar", "Trade")
        Message = Replace(Message, "Mazmorra", "Dungeon")
        Message = Replace(Message, "Invocar", "Summon")
        Message = Replace(Message, "Regresar", "Back")
        Message = Replace(Message, "Baúl", "Storage")
        Message = Replace(Message, "Humanos", "Humans")
        Message = Replace(Message, "Zorros", "Foxes")
        Message = Replace(Message, "Lobos", "Wolves")
        Message = Replace(Message, "Reptilianos", "Reptilians")
        Message = Replace(Message, "Temer", "Be afraid")
        Message = Replace(Message, "Intercambiar", "Trade")
        Message = Replace(Message, "Enemigo", "Enemy")
        Message = Replace(Message, "Entregar", "Give")

        ' From here the If lines match only a whole label. They run after the substring
        ' replacements above, so each compares against the label as those replacements left it.
        ' Once a label is turned into English, later whole-label checks no longer match it, so
        ' "Jefe del Mundo" becomes "World Boss" and is not caught by the following "Jefe" check.
        If Message = "Herrería" Then Message = "Forge"
        If Message = "Estrella" Then Message = "Star"
        If Message = "Habilidades" Then Message = "Spells"
        If Message = "Pines" Then Message = "Pins"
        If Message = "Pintar" Then Message = "Paint"
        If Message = "Bosque Oculto" Then Message = "Hidden Forest"
        If Message = "Velas" Then Message = "Candles"
        If Message = "Minijuegos" Then Message = "Minigames"
        If Message = "Rojo" Then Message = "Red"
        If Message = "Verde" Then Message = "Green"
        If Message = "Azul" Then Message = "Blue"
        If Message = "Regalo" Then Message = "Gift Box"
        If Message = "Disfraz" Then Message = "Costume"
        If Message = "Casa de la Bruja" Then Message = "Witch's House"
        If Message = "Jefe del Mundo" Then Message = "World Boss"
        If Message = "Jefe" Then Message = "Boss"
        If Message = "Letras" Then Message = "Letters"
        If Message = "Cinturones" Then Message = "Belts"
        If Message = "Príncipal" Then Message = "Main"
        If Message = "Secundaria" Then Message = "Secondary"
        If Message = "Tinte de Cabello" Then Message = "Hairstyle"
        If Message = "Corte de Cabello" Then Message = "Haircut"
        If Message = "Quitar" Then Message = "Remove"
        If Message = "Maestría" Then Message = "Skill Mastery"
        If Message = "Maestría de Nivel" Then Message = "Mastery Level"
        If Message = "Puntos de Maestría" Then Message = "Mastery Points"
        If Message = "Reclamar" Then Message = "Claim"
        If Message = "Ir a Patreon" Then Message = "Go to Patreon"
        ' This second group of substring replacements runs after the whole-label checks, and it
        ' also applies to these words inside longer labels.
        Message = Replace(Message, "Reiniciar", "Restart")
        Message = Replace(Message, "Viajar", "Travel")
        Message = Replace(Message, "Atajo", "Shortcut")
        Message = Replace(Message, "¿Quién eres?", "Who are you?")
        Message = Replace(Message, "Maestros", "Masters")
        Message = Replace(Message, "Registrar", "Register")
        If Message = "Jugar" Then Message = "Play"
        If Message = "Si" Then Message = "Yes"
        If Message = "Pirámide" Then Message = "Pyramid"
        If Message = "Común" Then Message = "Common"
        If Message = "Raro" Then Message = "Rare"
        If Message = "Habilidad" Then Message = "Skill"
        If Message = "Nave Espacial" Then Message = "Spaceship"
        If Message = "Canjear" Then Message = "Redeem"
        If Message = "Empaquetar" Then Message = "Wrap"
        If Message = "Comprar" Then Message = "Purchase"
        If Message = "Sanar" Then Message = "Heal"
        If Message = "Topo" Then Message = "Mole"
        If Message = "Rupias" Then Message = "Rupees"
        ' Both accent spellings of the question map to the same English text.
        If Message = "¿Sabías Que?" Or Message = "¿Sabías Qué?" Then Message = "Did you know?"
        If Message = "Reparar" Then Message = "Repair"
        If Message = "Armas" Then Message = "Weapons"
        If Message = "Ingresar" Then Message = "Enter"
        If Message = "Ir" Then Message = "Go"
        If Message = "Flechas" Then Message = "Arrows"
        If Message = "Evento" Then Message = "Event"
        If Message = "Herramientas" Then Message = "Tools"
        If Message = "Armas Gumber" Then Message = "Gumber Weapons"
        If Message = "Equipamiento" Then Message = "Equipments"
        If Message = "Estrellas" Then Message = "Stars"
        If Message = "Calaveras" Then Message = "Skulls"
        If Message = "Todos" Then Message = "All Races"
        If Message = "Información" Then Message = "Information"
        If Message = "Abandonar" Then Message = "Leave"
        If Message = "Fácil" Then Message = "Easy"
        If Message = "Difícil" Then Message = "Hard"
        If Message = "Navidad" Then Message = "Christmas"
        If Message = "Minas" Then Message = "Mines"
        If Message = "Oro" Then Message = "Gold"
        If Message = "Plata" Then Message = "Silver"
        If Message = "Bronce" Then Message = "Bronze"
        If Message = "Crear" Then Message = "Make"
        If Message = "Montura" Then Message = "Mount"
        If Message = "Común" Then Message = "Common"
        If Message = "Semanal" Then Message = "Weekly"
        If Message = "Reliquias" Then Message = "Relics"
        If Message = "Fútbol" Then Message = "Soccer"
        If Message = "Fútbol Americano" Then Message = "Football"
        If Message = "Baloncesto" Then Message = "Basketball"
        If Message = "Transformación" Then Message = "Polymorph"
        If Message = "Forjar" Then Message = "Forge"
        If Message = "Campo de Fútbol" Then Message = "Soccer Field"
        ' Channel labels keep their other text, so "Canal 2" becomes "Channel 2". The "Estrellas"
        ' check below likewise covers the word inside longer labels, which the whole-label check
        ' above does not.
        If InStr(Message, "Canal") > 0 Then Message = Message.Replace("Canal", "Channel")
        If InStr(Message, "Estrellas") > 0 Then Message = Message.Replace("Estrellas", "Stars")

Send:
        ' Convert.ToByte turns a Boolean into 0 or 1, so the ID is 617 when RightPlayer_IsBlocked
        ' is False and 618 when it is True. This check runs for Spanish and English clients alike,
        ' because the Spanish jump lands just above it.
        If Message = "Block" Then Message = GetText(617 + Convert.ToByte(RightPlayer_IsBlocked))

        Return Message
    End Function

    ''' <summary>
    ''' Text in the form "Spanish|English" is split on "|". The ES segment (index 0) is returned for
    ''' "ES" and the EN segment (index 1) otherwise, so "Hola|Hello" gives "Hola" or "Hello". Text
    ''' without a "|" is returned unchanged.
    ''' </summary>
    Function GetTranslatedText(Text As String) As String


        If InStr(Text, "|") = 0 Then Return Text

        Return Text.Split("|"c)(IIf(Options.Lang = "ES", MyLanguage.ES, MyLanguage.EN))
    End Function
    ''' <summary>
    ''' Fills Language(i).Text(j) for all three languages and IDs 0 to 1000 from files named
    ''' text{j}.lang in each language's folder. Each file holds two serialized objects, read in
    ''' order: Message, then Tutorial. A single Try wraps both loops, so the first missing or
    ''' unreadable file stops loading for all later IDs and languages, and the error goes only to
    ''' GetExceptionInfo.
    ''' </summary>
    Sub Load_FileLanguage()
        Try

            ' Runs from 0 to PT, i.e. 0, 1 and 2, one pass per language folder.
            For i = 0 To MyLanguage.PT
                Dim path As String = $"{GetAppPath()}\data files\data\language\"

                ' i follows the MyLanguage values: 0 is espanol, 1 english, 2 portuguese. These
                ' cases must stay in step with the enum.
                Select Case i
                    Case 0 : path &= "espanol\"
                    Case 1 : path &= "english\"
                    Case 2 : path &= "portuguese\"
                End Select


                ' The inclusive bound gives 1001 files per language, IDs 0 to 1000. This matches
                ' the upper bound in GetText and GetLanguage. The Language(i).Text arrays must
                ' already be sized to hold index 1000.
                For j = 0 To 1000
                    Dim file As String = $"{path}text{j}.lang"
                    ' FreeFile hands out an unused file number. The Finally below closes it after
                    ' each file even when a read throws, so no file stays open when the outer
                    ' Catch takes over.
                    Dim Filenum As Integer = FreeFile()

                    FileOpen(Filenum, file, OpenMode.Binary)
                    Try
                        FileGetObject(Filenum, Language(i).Text(j).Message)
                        FileGetObject(Filenum, Language(i).Text(j).Tutorial)
                    Finally
                        FileClose(Filenum)
                    End Try
                Next
            Next


        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Writes every entry back in the layout Load_FileLanguage reads, Message then Tutorial, for
    ''' each language and IDs 0 to 1000. It then reloads from disk so memory reflects what was
    ''' written.
    ''' </summary>
    Sub Save_FileLanguage()
        Try

            Dim Filenum As Integer

            For i = 0 To MyLanguage.PT
                Dim path As String = $"{GetAppPath()}\data files\data\language\"
                ' The folder mapping must match Load_FileLanguage exactly, or entries would be
                ' saved under one language and loaded under another.
                Select Case i
                    Case 0 : path &= "espanol\"
                    Case 1 : path &= "english\"
                    Case 2 : path &= "portuguese\"
                End Select

                For j = 0 To 1000
                    Dim file As String = $"{path}text{j}.lang"

                    Filenum = FreeFile()

                    ' The write order must match the read order in Load_FileLanguage. Swapping the
                    ' two FilePutObject calls would load Tutorial text as Message on the next
                    ' read.
                    FileOpen(Filenum, file, OpenMode.Binary, OpenAccess.Write)
                    Try
                        FilePutObject(Filenum, Language(i).Text(j).Message)
                        FilePutObject(Filenum, Language(i).Text(j).Tutorial)
                    Finally
                        FileClose(Filenum)
                    End Try
                Next
            Next

            ' The reload runs only after every write has succeeded. An exception in any write
            ' jumps past it to the Catch, leaving the in-memory tables as they were.
            Load_FileLanguage()
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' The loop starts at 1, so only English and Portuguese dialogue are read and the "espanol"
    ''' case is never reached. Each file mssg1 to mssg255 holds the shared Name followed by 25
    ''' Message/Sprite pairs. No exception is caught here, so a missing or unreadable file raises to
    ''' the caller.
    ''' </summary>
    Public Sub LoadFileQuestTalk()


        Dim Filenum As Long
        For i = 1 To MyLanguage.PT
            Dim path As String = $"{Application.StartupPath}\data files\data\language\"

            Select Case i
                Case 0 : path &= "espanol\"
                Case 1 : path &= "english\"
                Case 2 : path &= "portuguese\"
            End Select
            ' Dialogue indexes run from 1 to 255, so QuestTalk(0) is never filled by this loader.
            For j = 1 To 255
                Dim file As String = path & "mssg" & j.ToString() & ".lang"

                Filenum = FreeFile()
                FileOpen(Filenum, file, OpenMode.Binary)
                Try
                    ' Name is shared across languages and is read again from each language's file.
                    ' After the loop it holds the value from the portuguese file, the last one
                    ' read.
                    FileGetObject(Filenum, QuestTalk(j).Name)
                    For k = 1 To 25
                        ' Message and Sprite alternate for slots 1 to 25. Lang(i) keeps English
                        ' and Portuguese dialogue apart under the same j index.
                        FileGetObject(Filenum, QuestTalk(j).Lang(i).Message(k))
                        FileGetObject(Filenum, QuestTalk(j).Lang(i).Sprite(k))

                    Next
                Finally
                    FileClose(Filenum)
                End Try
            Next
        Next
    End Sub
    ''' <summary>
    ''' Mirrors LoadFileQuestTalk: for i = 1 and 2 (English and Portuguese) and dialogues 1 to 255
    ''' it writes Name, then 25 Message/Sprite pairs, the exact order the loader reads back. The
    ''' same in-memory Name goes into both language files. Unlike the loader, this catches errors
    ''' and passes them to GetExceptionInfo, and writing stops at the first failure.
    ''' </summary>
    Sub SaveFileQuestTalk()
        Try

            Dim Filenum As Long
            ' The bound 2 equals MyLanguage.PT, the bound the loader uses. The two must stay equal
            ' or one language's files would be written but never read.
            For i = 1 To 2
                Dim path As String = Application.StartupPath & "\data files\data\language\"

                Select Case i
                    Case 0 : path &= "espanol\"
                    Case 1 : path &= "english\"
                    Case 2 : path &= "portuguese\"
                End Select

                ' Starts at 1 like the loader, so the files written are mssg1 to mssg255.
                For j = 1 To 255
                    Dim file As String = path & "mssg" & j.ToString() & ".lang"

                    Filenum = FreeFile()
                    FileOpen(Filenum, file, OpenMode.Binary, OpenAccess.Write)

                    Try
                        FilePutObject(Filenum, QuestTalk(j).Name)
                        ' Each pair is written Message first, then Sprite, so the loader's
                        ' alternating reads put each value back into the same slot.
                        For k = 1 To 25
                            FilePutObject(Filenum, QuestTalk(j).Lang(i).Message(k))
                            FilePutObject(Filenum, QuestTalk(j).Lang(i).Sprite(k))
                        Next
                    Finally
                        FileClose(Filenum)
                    End Try
                Next
            Next
        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module
