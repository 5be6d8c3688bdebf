''' <summary>
''' Holds the client's shared game data as public module fields: tables of records indexed by id,
''' single current-state records, and the structure types they are built from. Most tables are
''' declared with an inclusive upper bound. Classes, Awards, Profession and QuestLog start as
''' Nothing and must be allocated before use. Each table element is a structure value, so reading
''' one into a variable copies it, and edits must go through the array element or be written back,
''' although array fields inside a copy still point at the same arrays. A few structures carry
''' logic. ItemRec derives trade, equipment and sale rules and a sale price from its own fields and
''' from modPlayer.PlayerProfession upgrade levels. Consumable, Attribute and MoralRec each pass
''' their fields in a fixed order to modGameEditors.CheckPacket, where one flag chooses between
''' sending and reading.
''' </summary>
Module modTypes
    ' General
    Public Connection As ConnectionRec
    ' Buttons a window's input handler scans, as many as HandleMouseDownByWindow checks by default.
    Public Const MAX_LIST As Integer = 50
    ''' <summary>
    ''' Array bounds here are inclusive. Player(MAX_PLAYERS) has MAX_PLAYERS + 1 slots, numbered 0
    ''' to MAX_PLAYERS, and Item(2000) has 2001. Loops over these tables should run To the bound
    ''' itself.
    ''' </summary>
    Public Player(MAX_PLAYERS) As modPlayer.PlayerRec
    ''' <summary>
    ''' Map is a single MapRec value, not a table. Its Tile(,), Npc() and Temp.Events() arrays stay
    ''' Nothing until something sizes them.
    ''' </summary>
    Public Map As MapRec
    ''' <summary>
    ''' Map is a structure, and SyncLock needs a reference type, so Map itself cannot be a lock
    ''' target. MapLock is a separate object allocated once when the module initialises, which makes
    ''' it usable for that purpose.
    ''' </summary>
    Public MapLock As Object = New Object()
    ''' <summary>
    ''' Every slot starts with default field values: strings Nothing, numbers 0, Booleans False and
    ''' array fields Nothing. A slot that was never filled therefore reads as Type 0, Rarity 0 and
    ''' price 0.
    ''' </summary>
    Public Item(2000) As ItemRec
    Public Projectil(100) As ProjectilRec
    Public Npc(500) As NpcRec
    ''' <summary>
    ''' Emoticons, MapItem, Shop, Spell and Animation all use bound 255, giving 256 slots each,
    ''' numbered 0 to 255.
    ''' </summary>
    Public Emoticons(255) As EmoticonsRec
    Public MapItem(255) As MapItemRec
    ''' <summary>
    ''' MapNpc, MapNpcCache and MiniMapNPC share the bound 50, so any index from 0 to 50 is in range
    ''' in all three.
    ''' </summary>
    Public MapNpc(50) As MapNpcRec
    Public Resource(100) As ResourceRec
    Public Shop(255) As ShopRec
    Public Spell(255) As SpellRec
    Public Animation(255) As AnimationRec
    ''' <summary>
    ''' Classes has no size here, so it is Nothing until a ReDim, and indexing it before then
    ''' throws.
    ''' </summary>
    Public Classes() As ClassRec
    ''' <summary>
    ''' One PartyRec value. Its Member() array is Nothing until sized, and MemberCount starts at 0.
    ''' </summary>
    Public Party As PartyRec
    ''' <summary>
    ''' Starts False, because module Boolean fields default to False until assigned.
    ''' </summary>
    Public TermsOfServiceBool As Boolean
    Public MapSoundCount As Integer
    ''' <summary>
    ''' Awards has no size here and must be given one with ReDim before any element is read.
    ''' </summary>
    Public Awards() As AwardsRec
    ''' <summary>
    ''' Profession has no size here and must be given one with ReDim before any element is read.
    ''' </summary>
    Public Profession() As ProfessionRec
    ''' <summary>
    ''' A single ActionRec value of the same type ConditionRec.Line uses. Its Var() and VarType()
    ''' arrays start as Nothing.
    ''' </summary>
    Public CacheLine As ActionRec
    Public Choice As ChoiceRec
    ''' <summary>
    ''' SFML.Graphics.Color is a structure, so each of the fifteen fields starts with R, G, B and A
    ''' all 0, which is fully transparent black, until a real color is assigned.
    ''' </summary>
    Public getColor As ColorRec
    ''' <summary>
    ''' Like getColor, each of the twenty colors here starts with all four channels at 0 until
    ''' assigned.
    ''' </summary>
    Public hairColor As HairColorRec
    ''' <summary>
    ''' All six arrays start as Nothing, and Update starts False.
    ''' </summary>
    Public AdminInfo As AdminInfoRec
    ''' <summary>
    ''' The selection indexes start at 0, and the Sprite(), Hair() and HairTint() arrays are Nothing
    ''' until sized.
    ''' </summary>
    Public createChar As createCharRec
    ''' <summary>
    ''' QuestLog is Nothing until a List is assigned to it.
    ''' </summary>
    Public QuestLog As List(Of Integer)
    Public Events As EventsRec
    ''' <summary>
    ''' Mode() inside ServerOptionRec is Nothing until sized, so it must be allocated before any
    ''' ServerModRec entry is read.
    ''' </summary>
    Public ServerOption As ServerOptionRec

    ''' <summary>
    ''' Client settings grouped into one value, with Options as the module's only instance. Because
    ''' this is a structure, code that copies Options into a local and edits the copy leaves the
    ''' module field unchanged unless it assigns the copy back.
    ''' </summary>
    Public Structure OptionsRec
        Dim Username As String
        Dim Music As Boolean
        Dim Sound As Boolean
        Dim VSync As Boolean
        Dim FullScreen As Boolean
        Dim Debug As Boolean
        Dim CheckLang As Boolean
        Dim WindowsCursor As Boolean
        Dim SaveID As Boolean
        Dim Zoom As Boolean
        Dim Lang As String
        ''' <summary>
        ''' Resolution, Launcher, MVolume and SVolume are Bytes, so each holds 0 to 255, and a
        ''' larger value assigned to them throws an OverflowException.
        ''' </summary>
        Dim Resolution As Byte
        Dim Launcher As Byte
        Dim MVolume As Byte
        Dim SVolume As Byte
        Dim ScreenShotFormat As String
        ''' <summary>
        ''' The types nested here are referred to from outside as OptionsRec.JoystickRec,
        ''' OptionsRec.UIRec and so on. Each has one field of its type in this structure.
        ''' </summary>
        Structure JoystickRec
            Dim Active As Boolean
            Dim Analog As Boolean
            Dim ID As Byte
        End Structure
        Dim MyJoystick As JoystickRec
        Structure GameOptionsRec
            Dim PlayerName As Boolean
            Dim BadWords As Boolean
        End Structure
        Dim Game As GameOptionsRec
        Structure UIRec
            Dim BigEmoticon As Boolean
            Dim Cooldown As Boolean
            Dim ExpBarPercent As Boolean
        End Structure
        Dim UI As UIRec
        Structure GraphicsRec
            Dim pickupAnimation As Boolean
        End Structure
        Dim Graphics As GraphicsRec
        Structure OptionWindow
            Dim fpsLimit As Byte
        End Structure
        Dim window As OptionWindow
        ''' <summary>
        ''' UInt16, so it holds 0 to 65535.
        ''' </summary>
        Dim clientSettingVersion As UInt16

        ''' <summary>
        ''' Any nonzero fpsLimit gives 60 and 0 gives 30, so the stored byte acts as an on/off
        ''' switch and is not the limit itself. fpsLimit 1 and fpsLimit 255 both give 60.
        ''' </summary>
        Public Function GetFPSLimit() As UInt32
            If window.fpsLimit > 0 Then
                Return 60
            End If

            Return 30
        End Function
    End Structure
    ''' <summary>
    ''' The single settings instance. Its string fields, such as Username, Lang and
    ''' ScreenShotFormat, are Nothing until assigned.
    ''' </summary>
    Public Options As OptionsRec
#Region "Languages"
    ''' <summary>
    ''' Bound 5 gives six strings each in RegisterStr and AccountStr, numbered 0 to 5. GetUserStr
    ''' and ResetPassStr have three each.
    ''' </summary>
    Public RegisterStr(5) As String
    Public AccountStr(5) As String
    Public GetUserStr(2) As String
    Public ResetPassStr(2) As String
#End Region
    ''' <summary>
    ''' Player() is Nothing until sized. Each entry pairs a Name with its own QuestList() array,
    ''' which must be allocated separately.
    ''' </summary>
    Public Structure OptionsQuestLogRec
        Dim Player() As OptionsPlayerQuestLogRec
    End Structure
    Public OptionsQuestLog As OptionsQuestLogRec
    Public Structure OptionsPlayerQuestLogRec
        Dim Name As String
        Dim QuestList() As Integer
    End Structure
    ''' <summary>
    ''' Pos() is an array of Vector2 values and starts as Nothing.
    ''' </summary>
    Public Structure OptionsInterfaceRec
        Dim Pos() As Vector2
    End Structure
    Public OptionsInterface As OptionsInterfaceRec
    ''' <summary>
    ''' Message is a List reference and stays Nothing until a New List is assigned. Calling Add on
    ''' it before then throws.
    ''' </summary>
    Public Structure ServerAnnouncementRec
        Dim Message As List(Of String)
        Dim Timer As Long
    End Structure
    Public ServerAnnouncement As ServerAnnouncementRec
    ''' <summary>
    ''' Nine Double fields. Numeric fields of a new value all start at 0.0.
    ''' </summary>
    Public Structure ServerModeRec
        Dim Experience As Double
        Dim Drill As Double
        Dim Drop As Double
        Dim Damage As Double
        Dim Heal As Double
        Dim Junk As Double
        Dim LostExp As Double
        Dim Party As Double
        Dim Profession As Double
    End Structure
    ''' <summary>
    ''' ServerOptionRec.Mode is an array of these, and each entry pairs a Value with a Timer.
    ''' </summary>
    Public Structure ServerModRec
        Dim Value As Double
        Dim Timer As Long
    End Structure
#Region "Set Message's"
    ''' <summary>
    ''' Bound 4 gives five slots each in TaskMsg and LogMsg.
    ''' </summary>
    Public TaskMsg(4) As TaskMsgRec
    Public LogMsg(4) As LogMsgRec
#End Region

#Region "Console Box Class, Message Box Class & Action Message's Class"
    Public MapNpcCache(50) As Integer
    Public MapSounds(255) As MapSoundRec
    ''' <summary>
    ''' 256 slots, numbered 0 to 255.
    ''' </summary>
    Public ActionMsg(255) As ActionMsgRec
    ''' <summary>
    ''' 301 slots, numbered 0 to 300. Each element's six arrays must be allocated before its frames
    ''' are indexed.
    ''' </summary>
    Public AnimInstance(300) As AnimInstanceRec
#End Region

#Region "GUI System"
    ''' <summary>
    ''' Buttons and CacheButtons share the bound 500, so slot i exists in both. Assigning one
    ''' ButtonRec to the other copies every field, because ButtonRec has no array fields.
    ''' </summary>
    Public Buttons(500) As ButtonRec
    Public CacheButtons(500) As ButtonRec
    ''' <summary>
    ''' GUIWindow and CacheGUIWindow share the bound 255. Copying a GUIWindowRec between them still
    ''' leaves both copies using the same button() array and the same GetClass object.
    ''' </summary>
    Public GUIWindow(255) As GUIWindowRec
    Public CacheGUIWindow(255) As GUIWindowRec
#End Region

#Region "Choice System"
    ''' <summary>
    ''' Bound 3 gives four slots, numbered 0 to 3.
    ''' </summary>
    Public CharData(3) As CharDataRec
#End Region
#Region "Array Tiny Map"
    ''' <summary>
    ''' Sized with MAX_PLAYERS, the same bound as Player, so one player index is in range for both
    ''' arrays.
    ''' </summary>
    Public MiniMapPlayer(MAX_PLAYERS) As MiniMapPlayerRec
    Public MiniMapNPC(50) As MiniMapNPCRec
#End Region
#Region "Animation of Foosteps"
    ''' <summary>
    ''' 41 slots. Each element's int() and bool() arrays are Nothing until sized, and
    ''' MoralRec.Packet needs them sized first.
    ''' </summary>
    Public Moral(40) As MoralRec
    Public Steps(255) As StepsRec
    ''' <summary>
    ''' Frames and CacheFrames share the bound 255. FramesRec has only scalar fields, so assigning
    ''' one slot to another copies everything.
    ''' </summary>
    Public Frames(255) As FramesRec
    Public CacheFrames(255) As FramesRec
#End Region
#Region "Array Hablar"
    Public Card(255) As CardsRec
    Public Crafting(255) As CraftingRec
#End Region
#Region "Array Animations World"
    ''' <summary>
    ''' Number and MapAnimation each have 301 slots, numbered 0 to 300.
    ''' </summary>
    Public Number(300) As NumberRec
    Public MapAnimation(300) As MapAnimationRec
#End Region
    Public Font(255) As FontRec
    Public QuestTalk(255) As QuestTalkRec
    ''' <summary>
    ''' Bound 3 gives four LanguageRec entries, and each one's Text() array must be sized
    ''' separately.
    ''' </summary>
    Public Language(3) As LanguageRec
    Public MapTopo(50) As MapTopoRec
    ''' <summary>
    ''' Condition and ConditionVars share the bound 500, so index i is in range in both, with 501
    ''' slots each.
    ''' </summary>
    Public Condition(500) As ConditionRec
    Public ConditionVars(500) As String
    ''' <summary>
    ''' 36 slots, numbered 0 to 35.
    ''' </summary>
    Public Light(35) As LightRec
    ''' <summary>
    ''' Puzzle and PlayPuzzle share the bound 50. PlayPuzzleRec holds a PuzzleRec by value, so
    ''' assigning Puzzle(i) to PlayPuzzle(i).Data copies the scalar fields, but both then point at
    ''' the same Cube(,) array.
    ''' </summary>
    Public Puzzle(50) As PuzzleRec
    Public PlayPuzzle(50) As PlayPuzzleRec
    ''' <summary>
    ''' 251 slots, numbered 0 to 250.
    ''' </summary>
    Public WeatherParticle(250) As ParticleRec

    ''' <summary>
    ''' Four Long fields. The module keeps 33 of these in tmrEnvinroment.
    ''' </summary>
    Public Structure tmrEnvinromentRec
        Dim X As Long
        Dim Y As Long
        Dim tmr As Long
        Dim rnd As Long
    End Structure
    Public tmrEnvinroment(32) As tmrEnvinromentRec
    ''' <summary>
    ''' 71 slots. Each region's name() array is Nothing until sized.
    ''' </summary>
    Public MapRegion(70) As RegionRec
    ''' <summary>
    ''' Bound 5 gives six entries, and each File() byte array is Nothing until filled.
    ''' </summary>
    Public MyMusic(5) As MyMusicRec
    ''' <summary>
    ''' Eleven FontDataRec slots, numbered 0 to 10.
    ''' </summary>
    Public FontData(10) As FontDataRec
    ''' <summary>
    ''' Six WorldRec slots. Each one's Map() array of WorldMapRec is sized separately.
    ''' </summary>
    Public World(5) As WorldRec
    ''' <summary>
    ''' 301 slots, and each Name() array starts as Nothing.
    ''' </summary>
    Public MapList(300) As MapListRec

    ''' <summary>
    ''' ItemRec is a value type. Assigning Item(i) to a variable copies its fields, so changes to
    ''' the copy's scalar fields do not reach the array. Array fields such as ClassReq, Int and Bool
    ''' still refer to the same arrays in both, and they stay Nothing until allocated.
    ''' </summary>
    Public Structure ItemRec
        Dim Name As String
        Dim Desc As String
        Dim revision As Integer
        ''' <summary>
        ''' Type is read by IsEquipment, CanSale and GetSalePrice, and each one checks different
        ''' values.
        ''' </summary>
        Dim Type As Byte
        Dim Data1 As UShort
        Dim Data2 As Integer
        ''' <summary>
        ''' CanTrade reads Rarity to make an exception for code 7, and GetSalePrice branches on it.
        ''' As a Byte it holds 0 to 255.
        ''' </summary>
        Dim Rarity As Byte
        ''' <summary>
        ''' Only values 1 and 3 change the result of CanTrade.
        ''' </summary>
        Dim BindType As Byte
        Dim Tool As Byte
        Dim Stackable As Boolean
        Dim Animation As UShort
        Dim ProjecTil As UShort
        Dim recipe As UShort
        Dim amount As Integer
        ''' <summary>
        ''' GetSalePrice uses this directly when it is above 0. Zero or a negative value makes it
        ''' derive a price instead.
        ''' </summary>
        Dim price As Integer
        Dim specialPrice As Integer
        Dim Pic As UShort
        Dim paperWidth As Byte
        Dim Paperdoll As ItemPaperdollRec
        Dim ClassReq() As Byte
        Dim AccessReq As Byte
        ''' <summary>
        ''' UShort, so 0 to 65535. GetSalePrice multiplies by it, and for types 2 to 4 that makes
        ''' the derived base grow with its square.
        ''' </summary>
        Dim LevelReq As UShort
        Dim Stat_Req() As UShort
        Dim Add_Stat() As UShort
        Dim Speed As Long
        Dim HPBonus As UShort
        Dim MPBonus As UShort
        Dim Element() As UShort
        Dim ElementChance() As Byte
        Dim VitalMode() As Integer
        Dim Overol As Integer
        Dim MType As Integer
        Dim WarpMap As UShort
        Dim WarpX As Byte
        Dim WarpY As Byte
        Dim isHair As Integer
        ''' <summary>
        ''' GetSalePrice reads Int(17), so this array needs at least 18 elements for the upgrade
        ''' step to run.
        ''' </summary>
        Dim Int() As Integer
        Dim Bool() As Boolean
        Dim UInt16() As UShort
        Dim stringList() As String
        Dim extraStat() As UShort
        Dim temp As ItemTempRec
        ''' <summary>
        ''' A nested structure stored by value. Its Packet routine reads or writes only the
        ''' percentage flag.
        ''' </summary>
        Dim consumable As Consumable
        ''' <summary>
        ''' Stored by value, so Item(i).attribute.Clear() resets the array's copy, while the same
        ''' call on a local copy of the item does not.
        ''' </summary>
        Dim attribute As Attribute
        Dim scriptnum As UShort

        ''' <summary>
        ''' Bind types 1 and 3 block trading unless Rarity is 7. Every other bind type can always be
        ''' traded.
        ''' </summary>
        Public Function CanTrade() As Boolean
            If BindType = 1 Or BindType = 3 Then
                ' BindType 3 with Rarity 5 gives False, BindType 3 with Rarity 7 gives True, and
                ' BindType 2 gives True whatever the Rarity.
                If Not (Rarity = 7) Then Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Equipment is Type 1 through 16 inclusive; Type 0 and Type 17 upward are not equipment.
        ''' </summary>
        Public Function IsEquipment() As Boolean
            Return Type >= 1 And Type <= 16
        End Function

        ''' <summary>
        ''' Only Type 22 is refused, and every other type, equipment included, can be sold. The
        ''' Boolean result is returned as Object.
        ''' </summary>
        Public Function CanSale() As Object
            Return Not (Type = 22)
        End Function

        ''' <summary>
        ''' Sale price rules, in order: Rarity 2 always sells for 0, a positive price is used as is,
        ''' and otherwise a base is derived from Type, Rarity and LevelReq. The upgrade step at the
        ''' end may then change the result. Any exception is logged and the value reached so far is
        ''' returned, which is 0 if it failed before a base was set.
        ''' </summary>
        Public Function GetSalePrice() As Integer
            ' These locals start at 0, 0 and 0.0. The catch block and the branches that assign
            ' nothing fall back on these values.
            Dim salePrice As Integer
            Dim upgradeLevel As UInteger
            Dim multiplier As Double
            Try
                ' This is checked before price, so a Rarity 2 item returns 0 even with a price
                ' set, and it skips the upgrade step.
                If Rarity = 2 Then
                    Return 0
                End If
                ' A price of zero or less means there is no fixed price, so the derived formula
                ' below is used instead.
                If price > 0 Then
                    salePrice = price
                Else
                    ' Types not listed here leave multiplier at 0, so their derived base is 0.
                    Select Case Type
                        Case 0
                            ' For Type 0 the multiplier is a flat rate, so the base grows linearly
                            ' with LevelReq. LevelReq 10 gives CInt(10 * 0.6) = 6 at Rarity 1 and
                            ' CInt(10 * 0.3) = 3 otherwise. IIf evaluates both branches, which
                            ' does no harm here because both are constants.
                            multiplier = CDbl(IIf(Rarity = 1, 0.6, 0.3))
                        ' For types 2 to 4 the multiplier already contains LevelReq, and the final
                        ' multiplication below applies LevelReq again, so the base grows with its
                        ' square. LevelReq 20 at Rarity 1 gives 1.5 * 20 = 30, then 20 * 30 = 600.
                        Case 2, 3, 4
                            If Rarity = 1 Or Rarity = 4 Then
                                multiplier = 1.5 * LevelReq
                            ElseIf Rarity = 5 Then
                                ' LevelReq 10 at Rarity 5 gives 1.75 * 10 = 17.5, then 10 * 17.5 =
                                ' 175.
                                multiplier = 1.75 * LevelReq
                            ElseIf Rarity = 6 Or Rarity = 8 Then
                                ' LevelReq 10 at Rarity 6 or 8 gives 1.85 * 10 = 18.5, then 10 *
                                ' 18.5 = 185.
                                multiplier = 1.85 * LevelReq
                            ElseIf Rarity = 9 Then
                                ' LevelReq 10 at Rarity 9 gives 1.95 * 10 = 19.5, then 10 * 19.5 =
                                ' 195.
                                multiplier = 1.95 * LevelReq
                            Else
                                ' Rarity 2 has already returned above, so this branch covers
                                ' Rarity 0, 3, 7 and 10 to 255. LevelReq 10 gives 1.05 * 10 =
                                ' 10.5, then 10 * 10.5 = 105.
                                multiplier = 1.05 * LevelReq
                            End If
                    End Select
                    ' CInt rounds halves to even and throws OverflowException above
                    ' Integer.MaxValue. A large LevelReq on types 2 to 4, such as 65535 at Rarity
                    ' 9, overflows; the catch logs it and 0 is returned.
                    salePrice = CInt(LevelReq * multiplier)
                End If
                ' Int(17) picks the profession whose upgrade(3) level counts: 1 uses profession 1,
                ' 3 uses profession 2, 2 uses profession 3, and 5 uses profession 4. Any other
                ' value leaves upgradeLevel at 0 and skips the step. Int must hold at least 18
                ' entries, or the index throws and the base price is returned without this step.
                Select Case Int(17)
                    Case 1
                        upgradeLevel = modPlayer.PlayerProfession(1).upgrade(3)
                    Case 3
                        upgradeLevel = modPlayer.PlayerProfession(2).upgrade(3)
                    Case 2
                        upgradeLevel = modPlayer.PlayerProfession(3).upgrade(3)
                    Case 5
                        upgradeLevel = modPlayer.PlayerProfession(4).upgrade(3)
                End Select
                ' Inside ItemRec the bare name Int refers to the Int() array field, so the
                ' conversion function has to be written with its full name. CInt rounds halves to
                ' even: upgradeLevel 1 gives 0.5, which becomes 0; 3 gives 1.5, which becomes 2; 5
                ' gives 2.5, which becomes 2. The outer Int leaves these whole numbers unchanged.
                If upgradeLevel > 0 Then salePrice = salePrice + Microsoft.VisualBasic.Conversion.Int(CInt(0.5 * upgradeLevel))
            Catch ex As Exception
                ' Exceptions are passed to GetExceptionInfo and not rethrown, so callers always
                ' get a number back.
                modGameLogic.GetExceptionInfo(ex, "", False)
            End Try
            ' Reached by every path except the early Rarity 2 return, including the path through
            ' the catch block.
            Return salePrice
        End Function
    End Structure

    ''' <summary>
    ''' Its one Boolean starts False. Because Packet uses a single routine for both directions, the
    ''' send and read sides share one field order.
    ''' </summary>
    Public Structure Consumable
        Dim percentage As Boolean

        ''' <summary>
        ''' The same routine sends or reads, chosen by sendPacket. percentage is the only field in
        ''' the layout.
        ''' </summary>
        Public Sub Packet(buffer As ByteBuffer, sendPacket As Boolean)
            modGameEditors.CheckPacket(buffer, percentage, sendPacket)
        End Sub
    End Structure

    ''' <summary>
    ''' Five Short fields, each holding -32768 to 32767 and starting at 0.
    ''' </summary>
    Public Structure Attribute
        Dim dodge As Short
        Dim skull As Short
        Dim bronzeSkull As Short
        Dim expPenalty As Short
        Dim bleedingDamage As Short

        ''' <summary>
        ''' Resets all five values to 0. Call it on the stored field itself, such as
        ''' Item(i).attribute.Clear(), because calling it on a copied structure leaves the original
        ''' unchanged.
        ''' </summary>
        Public Sub Clear()
            dodge = 0
            skull = 0
            bronzeSkull = 0
            expPenalty = 0
            bleedingDamage = 0
        End Sub

        ''' <summary>
        ''' One routine serves both directions, with _send choosing between them. The field order
        ''' here is the packet layout, so adding, removing or reordering a field must be matched on
        ''' the other end.
        ''' </summary>
        Public Sub Packet(_buffer As ByteBuffer, _send As Boolean)
            modGameEditors.CheckPacket(_buffer, dodge, _send)
            modGameEditors.CheckPacket(_buffer, skull, _send)
            modGameEditors.CheckPacket(_buffer, bronzeSkull, _send)
            modGameEditors.CheckPacket(_buffer, expPenalty, _send)
            modGameEditors.CheckPacket(_buffer, bleedingDamage, _send)
        End Sub
    End Structure

    ''' <summary>
    ''' One entry in the Moral table, which has 41 slots. Its int() and bool() arrays must be
    ''' allocated to the sizes Packet indexes before Packet is called.
    ''' </summary>
    Public Structure MoralRec
        Dim name As String
        Dim int() As Integer
        Dim bool() As Boolean
        Dim allow As AllowRec

        ''' <summary>
        ''' Packet layout: name, then 26 bool flags, then one int for each MyMoralInt value, then
        ''' warp and canCastBuff. Before this runs, bool needs at least 26 elements and int at least
        ''' GetEnumMax(Of MyMoralInt)() + 1, or the indexing throws. Adding a value to MyMoralInt
        ''' changes the packet length.
        ''' </summary>
        Public Sub Packet(_buffer As ByteBuffer, _send As Boolean)
            ' A Nothing name becomes "" so CheckPacket is never given Nothing for name.
            If String.IsNullOrEmpty(name) Then
                name = ""
            End If
            modGameEditors.CheckPacket(_buffer, name, _send)
            For i As Integer = 0 To 25
                modGameEditors.CheckPacket(_buffer, bool(i), _send)
            Next
            ' The For loop evaluates its end value once, when the loop starts, so GetEnumMax runs
            ' once per call rather than once per element.
            For i As Integer = 0 To modGeneral.GetEnumMax(Of modEnumerations.MyMoralInt)()
                modGameEditors.CheckPacket(_buffer, int(i), _send)
            Next
            ' The two allow flags come after every int, so they are always the last two values in
            ' the layout.
            modGameEditors.CheckPacket(_buffer, allow.warp, _send)
            modGameEditors.CheckPacket(_buffer, allow.canCastBuff, _send)
        End Sub

        ''' <summary>
        ''' Nested inside MoralRec and written as MoralRec.AllowRec from outside. Both flags start
        ''' False.
        ''' </summary>
        Public Structure AllowRec
            Dim warp As Boolean
            Dim canCastBuff As Boolean
        End Structure
    End Structure

    ''' <summary>
    ''' Per-instance state for an NPC placed on a map, held in MapNpc. The arrays Vital, ProjecTil,
    ''' Tile and Paperdoll are Nothing until sized.
    ''' </summary>
    Public Structure MapNpcRec
        ''' <summary>
        ''' UShort, so it holds 0 to 65535.
        ''' </summary>
        Dim Num As UShort
        Dim Target As UShort
        Dim targetType As Byte
        Dim Vital() As Long
        Dim Pos As Vector2
        Dim dir As Byte
        Dim HPSetTo As Long
        Dim Offset As MapNpcOffsetRec
        Dim XOffset As Integer
        Dim YOffset As Integer
        Dim Moving As Integer
        Dim Attacking As Integer
        Dim AttackTimer As Long
        Dim Steps As Long
        Dim AttackNum As Long
        Dim AnimTimer As Integer
        Dim ProjecTil() As NPCProjectilRec
        Dim AutoTarget As Vector2
        Dim Tile() As NpcTileRec
        Dim questIcon As Integer
        Dim buffs As NpcBuff
        ''' <summary>
        ''' Reuses the TrappedRec type nested in modPlayer.PlayerRec, so changing that type also
        ''' changes the layout here.
        ''' </summary>
        Dim Trapped As modPlayer.PlayerRec.TrappedRec
        Dim Paperdoll() As UShort

        ''' <summary>
        ''' all() holds one buff code per slot, and status holds four flags. Clear(index) keeps the
        ''' two in step for codes 9, 10, 13 and 36.
        ''' </summary>
        Public Structure NpcBuff
            Dim all() As Byte
            Dim status As BuffStatus

            ''' <summary>
            ''' The buff code in all(npcBuffIndex) is read before the slot is zeroed, so the
            ''' matching status flag can be switched off first: 9 burned, 10 freezing, 13 poisoned,
            ''' 36 bleeding. Every other code only clears the slot. all must be allocated, and
            ''' npcBuffIndex must lie within its bounds.
            ''' </summary>
            Public Sub Clear(npcBuffIndex As Byte)
                Select Case all(npcBuffIndex)
                    Case 9
                        status.burned.active = False
                    Case 10
                        status.freezing.active = False
                    Case 13
                        status.poisoned.active = False
                    Case 36
                        status.bleeding.active = False
                    Case 11
                    ' 11 and 12 are matched but do nothing beyond the slot reset that follows.
                    Case 12
                End Select
                ' This runs for every code, so after Clear the slot always reads 0.
                all(npcBuffIndex) = 0
            End Sub

            ''' <summary>
            ''' Holds four StatusNegative flags. NpcBuff.Clear switches them off, and so does this
            ''' structure's own Clear.
            ''' </summary>
            Public Structure BuffStatus
                Dim burned As StatusNegative
                Dim freezing As StatusNegative
                Dim poisoned As StatusNegative
                Dim bleeding As StatusNegative

                ''' <summary>
                ''' Only the four flags are reset and the codes in all are left as they are. Use
                ''' NpcBuff.Clear on each slot to clear both.
                ''' </summary>
                Public Sub Clear()
                    burned.active = False
                    freezing.active = False
                    poisoned.active = False
                    bleeding.active = False
                End Sub

                ''' <summary>
                ''' One Boolean, which starts False in a new value.
                ''' </summary>
                Public Structure StatusNegative
                    Dim active As Boolean
                End Structure
            End Structure
        End Structure
    End Structure

    ''' <summary>
    ''' Apart from Message, every field is a Long. A cleared entry reads 0 for its timers and
    ''' coordinates.
    ''' </summary>
    Public Structure ActionMsgRec
        Dim Message As String
        Dim Created As Long
        Dim Type As Long
        Dim color As Long
        Dim Scroll As Long
        Dim X As Long
        Dim Y As Long
        Dim Timer As Long
    End Structure

    ''' <summary>
    ''' Each condition line is one of these, through ConditionRec.Line(). Var() and VarType() start
    ''' as Nothing and are sized separately.
    ''' </summary>
    Public Structure ActionRec
        Dim Void As Byte
        Dim ActionType As Byte
        Dim NextLine As UShort
        Dim EndCode As Boolean
        Dim OrCode As Boolean
        Dim AndCode As Boolean
        Dim Modifier As Byte
        Dim ToEntity As Byte
        Dim ElseCode As Boolean
        Dim IsChoice As Boolean
        Dim Var() As String
        Dim VarType() As Byte
        Dim BreakPoint As Boolean
    End Structure

    ''' <summary>
    ''' Six arrays and one flag. Each array is sized on its own, so their lengths do not have to
    ''' match.
    ''' </summary>
    Public Structure AdminInfoRec
        Dim Map() As String
        Dim Level() As Long
        Dim PlayersOfMap() As UShort
        Dim Puzzle() As String
        Dim PartyQuest() As String
        Dim Elements() As String
        Dim Update As Boolean
    End Structure

    ''' <summary>
    ''' Six array fields (Timer, Used, LoopIndex, FrameIndex, layer and tempColor) start as Nothing
    ''' and must each be allocated before indexing.
    ''' </summary>
    Public Structure AnimInstanceRec
        Dim Animation As UShort
        Dim X As Long
        Dim Y As Long
        Dim Duration As Long
        Dim lockindex As Integer
        Dim LockType As Byte
        Dim Timer() As Long
        Dim Used() As Boolean
        Dim LoopIndex() As Long
        Dim FrameIndex() As Long
        Dim layer() As AnimationLayerRec
        Dim tempColor() As SFML.Graphics.Color
        Dim MasterSprite As Integer
        Dim MasterPos As Vector2
        Dim MasterTimer As Long
    End Structure

    ''' <summary>
    ''' Holds color as a String, while most other records here use SFML.Graphics.Color.
    ''' </summary>
    Public Structure AnimationLayerRec
        Dim frames As Byte
        Dim sprite As UShort
        Dim color As String
        Dim offset As Vector2
        Dim repeat As Byte
        Dim duration As Integer
    End Structure

    ''' <summary>
    ''' Copying an AnimationRec shares its layer() array, so editing a layer through the copy also
    ''' changes the table entry.
    ''' </summary>
    Public Structure AnimationRec
        Dim Name As String
        Dim layer() As AnimationLayerRec
        Dim Sound As String
        Dim SoundValue As Byte
    End Structure

    Public Structure AwardsLevelRec
        Dim Required As Integer
        Dim Icon As Integer
        Dim AP As Integer
        Dim Calaveras As Integer
    End Structure

    ''' <summary>
    ''' Level() is an array of AwardsLevelRec. LevelCount is a separate Integer stored beside it.
    ''' </summary>
    Public Structure AwardsRec
        Dim Name As String
        Dim ESName As String
        Dim Desc As String
        Dim Type As Byte
        Dim Level() As AwardsLevelRec
        Dim LevelCount As Integer
        Dim Blocked As Boolean
    End Structure

    ''' <summary>
    ''' X, Y and PicNum are Long while Width and Height are Integer. Every field is scalar, so a
    ''' copy is complete.
    ''' </summary>
    Public Structure ButtonRec
        Dim Num As Integer
        Dim state As Byte
        Dim X As Long
        Dim Y As Long
        Dim Width As Integer
        Dim Height As Integer
        Dim Visible As Boolean
        Dim PicNum As Long
        Dim Name As String
        Dim Sound As String
        Dim Color As String
        Dim FlipHorizontal As Boolean
        Dim flipV As Boolean
    End Structure

    Public Structure CardsRec
        Dim Name As String
        Dim Desc As String
        Dim Num As Integer
        Dim Card As Integer
        Dim Sprite As Integer
        Dim Icon As Integer
        Dim Offset As Vector2
    End Structure

    ''' <summary>
    ''' HairTint starts as transparent black (all channels 0). Equip(), CashEquip() and Invisible()
    ''' are Nothing until sized.
    ''' </summary>
    Public Structure CharDataRec
        Dim Name As String
        Dim Level As Integer
        Dim Classes As Integer
        Dim Sprite As Integer
        Dim Hair As Integer
        Dim Sex As Byte
        Dim HairTint As SFML.Graphics.Color
        Dim notHair As Boolean
        Dim Equip() As UShort
        Dim CashEquip() As UShort
        Dim Invisible() As Boolean
    End Structure

    ''' <summary>
    ''' ChoiceArray() starts as Nothing. Max and the text fields are plain Integers starting at 0.
    ''' </summary>
    Public Structure ChoiceRec
        Dim myChoice As Integer
        Dim choiceText As Integer
        Dim choiceSelText As Integer
        Dim genDialog As Integer
        Dim Sprite As Integer
        Dim DialogType As Integer
        Dim choiceDialog As String
        Dim Max As Integer
        Dim ChoiceArray() As String
        Dim Code As Boolean
        Dim isCondition As Boolean
        Dim ConditionLine As Vector2
    End Structure

    Public Structure ClassHairTintRec
        Dim Name As String
        Dim Color As SFML.Graphics.Color
        Dim Premium As Boolean
    End Structure

    ''' <summary>
    ''' All five array fields start as Nothing. Classes itself also has no size until a ReDim.
    ''' </summary>
    Public Structure ClassRec
        Dim Name As String
        Dim Stat() As Byte
        Dim Sprite() As ClassSpriteRec
        Dim Hair() As ClassSpriteRec
        Dim HairTint() As ClassHairTintRec
        Dim Vital() As Long
    End Structure

    ''' <summary>
    ''' Scalar fields only, so assigning one ClassSpriteRec to another copies every value.
    ''' </summary>
    Public Structure ClassSpriteRec
        Dim Name As String
        Dim Male As Integer
        Dim Female As Integer
        Dim MFace As Integer
        Dim FFace As Integer
        Dim Premium As Boolean
    End Structure

    Public Structure ColorRec
        Dim Original As SFML.Graphics.Color
        Dim Red As SFML.Graphics.Color
        Dim Blue As SFML.Graphics.Color
        Dim Green As SFML.Graphics.Color
        Dim Black As SFML.Graphics.Color
        Dim Lilac As SFML.Graphics.Color
        Dim Yellow As SFML.Graphics.Color
        Dim Orange As SFML.Graphics.Color
        Dim Aquamarine As SFML.Graphics.Color
        Dim Brown As SFML.Graphics.Color
        Dim Cyan As SFML.Graphics.Color
        Dim SkyBlue As SFML.Graphics.Color
        Dim Gray As SFML.Graphics.Color
        Dim Magenta As SFML.Graphics.Color
        Dim Pink As SFML.Graphics.Color
    End Structure

    ''' <summary>
    ''' Line() holds ActionRec entries and MaxLines is a separate UShort. Bool() is sized on its
    ''' own.
    ''' </summary>
    Public Structure ConditionRec
        Dim Name As String
        Dim MeetReq As String
        Dim Sprite As ConditionSpriteRec
        Dim ShowName As Boolean
        Dim OnJoin As Boolean
        Dim Bool() As Boolean
        Dim Faceset As UShort
        Dim Switch As UShort
        Dim Npc As UShort
        Dim Line() As ActionRec
        Dim MaxLines As UShort
    End Structure

    Public Structure ConditionSpriteRec
        Dim Pic As UShort
        Dim Width As UShort
        Dim Height As UShort
        Dim Type As Byte
        Dim Mask As Byte
        Dim MyFrame As Vector2
        Dim Offset As Vector2
    End Structure

    ''' <summary>
    ''' Port is an Integer, which holds more than the 0 to 65535 range of TCP and UDP ports.
    ''' </summary>
    Public Structure ConnectionRec
        Dim IP As String
        Dim Port As Integer
    End Structure

    Public Structure ControlRec
        Dim ID As Integer
    End Structure

    ''' <summary>
    ''' ItemReq() and ItemVal() are two separate UShort arrays, and each is Nothing until sized.
    ''' </summary>
    Public Structure CraftingRec
        Dim Name As String
        Dim Desc As String
        Dim ItemReq() As UShort
        Dim ItemVal() As UShort
        Dim Reward As UShort
        Dim RewardVal As UShort
    End Structure

    ''' <summary>
    ''' Looop is the field's actual name. CustomSize is a Vector2 and the offsets are Longs.
    ''' </summary>
    Public Structure EachMapAnimationRec
        Dim Sprite As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Size As Byte
        Dim Frames As Byte
        Dim Layer As Byte
        Dim Looop As Long
        Dim XOffset As Long
        Dim YOffset As Long
        Dim Transport As Long
        Dim CustomSize As Vector2
    End Structure

    ''' <summary>
    ''' Name() is an array, unlike Command, and must be sized before it is indexed.
    ''' </summary>
    Public Structure EmoticonsRec
        Dim Name() As String
        Dim Command As String
        Dim Image As UShort
        Dim IsDefault As Boolean
        Dim Animated As Boolean
        Dim Unlocked As Boolean
    End Structure

    Public Structure EventsRankRec
        Dim name As String
        Dim level As UShort
        Dim classes As Byte
        Dim score As Long
    End Structure

    ''' <summary>
    ''' Name() and Players() are independent arrays, and each starts as Nothing.
    ''' </summary>
    Public Structure EventsRec
        Dim Name() As String
        Dim Players() As EventsRankRec
    End Structure

    ''' <summary>
    ''' Font() is a byte array and stays Nothing until filled.
    ''' </summary>
    Public Structure FontDataRec
        Dim Name As String
        Dim Font() As Byte
        Dim Sprite As Integer
        Dim Separation As Integer
        Dim Height As Integer
    End Structure

    ''' <summary>
    ''' Ascii() and Width() start as Nothing. Leng is a Long separate from both.
    ''' </summary>
    Public Structure FontRec
        Dim Ascii() As String
        Dim Width() As Long
        Dim X As Long
        Dim Y As Long
        Dim Scroll As Long
        Dim Active As Boolean
        Dim Leng As Long
    End Structure

    ''' <summary>
    ''' The frame, timer, paperdoll-frame and left values are four numbered fields each, not arrays,
    ''' so code cannot loop over them by index.
    ''' </summary>
    Public Structure FramesRec
        Dim Name As String
        Dim Pic As Long
        Dim PaperCheck As Byte
        Dim Frame1 As Long
        Dim Frame2 As Long
        Dim Frame3 As Long
        Dim Frame4 As Long
        Dim Timer1 As Long
        Dim Timer2 As Long
        Dim Timer3 As Long
        Dim Timer4 As Long
        Dim Paperdoll As Long
        Dim PFrame1 As Long
        Dim PFrame2 As Long
        Dim PFrame3 As Long
        Dim PFrame4 As Long
        Dim Left1 As Long
        Dim Left2 As Long
        Dim Left3 As Long
        Dim Left4 As Long
        Dim KillPaperdoll As Byte
    End Structure

    ''' <summary>
    ''' GetClass is typed Object, so it can hold any reference, and a value type stored in it is
    ''' boxed. Copying the record copies that reference, not the object.
    ''' </summary>
    Public Structure GUIWindowRec
        Dim Name As String
        Dim pic As Integer
        Dim Type As Long
        Dim X As Integer
        Dim Y As Integer
        Dim X2 As Long
        Dim Y2 As Long
        Dim defaultX As Integer
        Dim defaultY As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim isString As Boolean
        Dim Max As Long
        Dim button() As Long
        Dim Drag As Boolean
        Dim Press As Boolean
        Dim Escape As Boolean
        Dim Up As Boolean
        Dim Zoom As Boolean
        Dim IsVisible As Boolean
        Dim CloseX As Integer
        Dim CloseY As Integer
        Dim ScreenPosition As Integer
        Dim defaultScreenPosition As Integer
        Dim UIName As Integer
        Dim Text As String
        Dim Visible As Boolean
        Dim CanWrite As Boolean
        Dim Resized As Vector2
        Dim GetClass As Object
        Dim zoomResolution As Byte
        ''' <summary>
        ''' A nested UIRestriction value whose two flags, movement and cast, start False.
        ''' </summary>
        Dim block As UIRestriction

        Public Structure UIRestriction
            Dim movement As Boolean
            Dim cast As Boolean
        End Structure
    End Structure

    Public Structure GameFontsRec
        Dim Name As String
    End Structure

    Public Structure HairColorRec
        Dim White As SFML.Graphics.Color
        Dim Black As SFML.Graphics.Color
        Dim Brown As SFML.Graphics.Color
        Dim LightBrown As SFML.Graphics.Color
        Dim Yellow As SFML.Graphics.Color
        Dim Gray As SFML.Graphics.Color
        Dim Red As SFML.Graphics.Color
        Dim Orange As SFML.Graphics.Color
        Dim Pink As SFML.Graphics.Color
        Dim SkyBlue As SFML.Graphics.Color
        Dim MudBrown As SFML.Graphics.Color
        Dim IceBlue As SFML.Graphics.Color
        Dim Magenta As SFML.Graphics.Color
        Dim DarkGray As SFML.Graphics.Color
        Dim Orange2 As SFML.Graphics.Color
        Dim BrownOrange As SFML.Graphics.Color
        Dim BrownWood As SFML.Graphics.Color
        Dim GrayYellow As SFML.Graphics.Color
        Dim Atenuar As SFML.Graphics.Color
        Dim LightBrown2 As SFML.Graphics.Color
    End Structure

    ''' <summary>
    ''' Slot is UShort (0 to 65535) and sType is a Byte.
    ''' </summary>
    Public Structure HotbarRec
        Dim Slot As UShort
        Dim sType As Byte
    End Structure

    Public Structure InPartyQuestRec
        Dim time As Integer
    End Structure

    ''' <summary>
    ''' sprite is a UShort and offset a Vector2. Both are copied with the item.
    ''' </summary>
    Public Structure ItemPaperdollRec
        Dim sprite As UShort
        Dim offset As Vector2
    End Structure

    ''' <summary>
    ''' A single SFML color, which starts as transparent black in a fresh ItemRec.
    ''' </summary>
    Public Structure ItemTempRec
        Dim color As SFML.Graphics.Color
    End Structure

    ''' <summary>
    ''' Text() is an array of LanguageTextRec, each holding a Message and a Tutorial number.
    ''' </summary>
    Public Structure LanguageRec
        Dim Text() As LanguageTextRec
    End Structure

    Public Structure LanguageTextRec
        Dim Message As String
        Dim Tutorial As Integer
    End Structure

    ''' <summary>
    ''' BlinkRatio is a Double and Ratio an Integer, and Color starts as transparent black.
    ''' </summary>
    Public Structure LightRec
        Dim Name As String
        Dim OffSet As Vector2
        Dim Color As SFML.Graphics.Color
        Dim Ratio As Integer
        Dim BlinkRatio As Double
    End Structure

    ''' <summary>
    ''' Transparent is an Integer kept beside nColor. Created and dY are Longs.
    ''' </summary>
    Public Structure LogMsgRec
        Dim Msg As String
        Dim nColor As SFML.Graphics.Color
        Dim Created As Long
        Dim Transparent As Integer
        Dim dY As Long
    End Structure

    ''' <summary>
    ''' Anim() is an array of EachMapAnimationRec and is Nothing until sized.
    ''' </summary>
    Public Structure MapAnimationRec
        Dim Anim() As EachMapAnimationRec
        Dim WeatherType As Byte
        Dim WeatherSpeed As Long
        Dim WeatherRate As Long
        Dim EarthType As Long
        Dim EarthSprite1 As Long
        Dim EarthSprite2 As Long
        Dim EarthSprite3 As Long
        Dim World As Byte
    End Structure

    Public Structure MapEditorDataRec
        Dim Data1 As Integer
        Dim Data2 As Integer
        Dim Data3 As Integer
        Dim Data4 As String
    End Structure

    Public Structure MapEventRec
        Dim Sprite As UShort
        Dim Mode As Byte
        Dim Pos As Vector2
        Dim myFrame As Vector2
        Dim Name As String
        Dim OnJoin As Boolean
        Dim Mask As Byte
        Dim Width As Integer
        Dim Height As Integer
        Dim Offset As Vector2
    End Structure

    ''' <summary>
    ''' Item has the type InvItemRec nested in clsItem, so it follows that type's layout. Stat() is
    ''' Nothing until sized.
    ''' </summary>
    Public Structure MapItemRec
        Dim Item As clsItem.InvItemRec
        Dim Slot As Byte
        Dim Stat() As Byte
        Dim Frame As Byte
        Dim pos As Vector2
        Dim X2 As Long
        Dim Y2 As Long
        Dim XTmr As Long
        Dim Timer As Long
        Dim Up As Boolean
        Dim YTmr As Long
        Dim Jump As Byte
        Dim pIndex As Integer
        Dim pTimer As Long
        Dim Angle As Integer
    End Structure

    Public Structure MapListRec
        Dim Name() As String
    End Structure

    Public Structure MapNpcOffsetRec
        Dim X As Integer
        Dim Y As Integer
        Dim Type As Byte
        Dim Toggle As Boolean
    End Structure

    ''' <summary>
    ''' Holds one map's settings and tiles. Map is the module's single instance, and copying it
    ''' shares Tile(,), Npc() and Temp.Events().
    ''' </summary>
    Public Structure MapRec
        Dim ID As Integer
        Dim Name As String
        Dim ESName As String
        Dim Region As Integer
        Dim Image As Integer
        Dim Revision As Integer
        Dim Moral As Integer
        Dim Up As Integer
        Dim Down As Integer
        Dim Left As Integer
        Dim Right As Integer
        Dim BootMap As Integer
        Dim BootX As Integer
        Dim BootY As Integer
        ''' <summary>
        ''' MaxX and MaxY are Bytes and cannot exceed 255.
        ''' </summary>
        Dim MaxX As Byte
        Dim MaxY As Byte
        ''' <summary>
        ''' A two-dimensional array that starts as Nothing and must be sized before any Tile(x, y)
        ''' access.
        ''' </summary>
        Dim Tile(,) As TileRec
        Dim tileOffset As Vector2
        Dim Npc() As Integer
        Dim FogOpacity As Byte
        Dim Fog As Integer
        Dim FogSpeed As Integer
        Dim tileA As Integer
        Dim tileB As Integer
        Dim DayNight As Integer
        Dim Parallax As Integer
        Dim ParallaxType As Byte
        Dim Ambience As String
        Dim Lighting As Boolean
        Dim NightAlpha As Integer
        Dim Instance_Max As Integer
        Dim MapCondition As Integer
        ''' <summary>
        ''' Puzzle and Drill are QuadVector values, stored by value inside the map.
        ''' </summary>
        Dim Puzzle As QuadVector
        Dim Drill As QuadVector
        Dim BackgroundColor As String
        Dim PlayerStore As Boolean
        Dim Temp As MapTempRec
    End Structure

    ''' <summary>
    ''' HitWood is a Single and FallAngle an Integer, while the state fields are Bytes.
    ''' </summary>
    Public Structure MapResourceRec
        Dim X As Integer
        Dim Y As Integer
        Dim ResourceState As Byte
        Dim Frame As Byte
        Dim Shadow As Byte
        Dim FallDir As Byte
        Dim FallAngle As Integer
        Dim HitWood As Single
    End Structure

    ''' <summary>
    ''' SoundHandle is a String, not an object. Repeat, isLoop and Destroy are plain fields read by
    ''' whatever code plays the sound.
    ''' </summary>
    Public Structure MapSoundRec
        Dim pos As Vector2
        Dim SoundHandle As String
        Dim getTick As Long
        Dim timer As Long
        Dim Repeat As Integer
        Dim SoundIndex As UShort
        Dim isLoop As Boolean
        Dim Destroy As Boolean
        Dim Playing As Boolean
        Dim delay As Long
    End Structure

    ''' <summary>
    ''' EventCount is a UShort kept beside the Events() array, which is sized separately.
    ''' </summary>
    Public Structure MapTempRec
        Dim EventCount As UShort
        Dim Events() As MapEventRec
    End Structure

    ''' <summary>
    ''' Item(), ItemVal() and Luck() are three separate Long arrays, and each is Nothing until
    ''' sized.
    ''' </summary>
    Public Structure MapTopoRec
        Dim Name As String
        Dim Depth As Long
        Dim Item() As Long
        Dim ItemVal() As Long
        Dim Luck() As Long
    End Structure

    ''' <summary>
    ''' HairTint is stored as a String here, while CharDataRec keeps it as an SFML color.
    ''' </summary>
    Public Structure MemberPartyRec
        Dim index As Integer
        Dim Level As Integer
        Dim Hair As Integer
        Dim Sprite As Integer
        Dim Classes As Integer
        Dim Map As Integer
        Dim Mask As Integer
        Dim Helmet As Integer
        Dim Name As String
        Dim HairTint As String
    End Structure

    Public Structure MiniMapNPCRec
        Dim X As Long
        Dim Y As Long
    End Structure

    Public Structure MiniMapPlayerRec
        Dim X As Long
        Dim Y As Long
    End Structure

    Public Structure MyMusicRec
        Dim Name As String
        Dim Format As String
        Dim File() As Byte
    End Structure

    ''' <summary>
    ''' All numeric fields are Long, and Launched starts False.
    ''' </summary>
    Public Structure NPCProjectilRec
        Dim num As Long
        Dim TravelTime As Long
        Dim timer As Long
        Dim Direction As Long
        Dim X As Long
        Dim Y As Long
        Dim stateX As Long
        Dim stateY As Long
        Dim Launched As Boolean
    End Structure

    ''' <summary>
    ''' Many of the arrays here (DropItem, int, vec, bool, Spell, QuestList, ScriptList and others)
    ''' start as Nothing and are sized separately. Copying an NpcRec shares them.
    ''' </summary>
    Public Structure NpcRec
        Dim name As String
        Dim AttackSay As String
        Dim AttackSound As String
        Dim behaviour As Byte
        Dim Range As Byte
        Dim category As Byte
        Dim DropItem() As UShort
        Dim DropItemValue() As UShort
        Dim DropChance() As UShort
        Dim cardId As UShort
        Dim CardDrop As UShort
        Dim int() As Integer
        Dim vec() As Vector2
        Dim bool() As Boolean
        Dim weakthan() As WeakThanRec
        Dim Spell() As UShort
        Dim element() As Short
        Dim RequireVar As UShort
        Dim Light As UShort
        Dim QuestList() As UShort
        Dim ScriptList() As NpcScriptListRec
        Dim offset As Vector2
        Dim requirement As NpcRequirement
        Dim lockDirectional As Boolean
        Dim canAvoidDebuff As Byte
        Dim location As NpcLocation

        ''' <summary>
        ''' Each value is set explicitly, so inserting a member does not renumber the others.
        ''' </summary>
        Public Enum NpcBehaviour As Integer
            aggressive = 0
            neutral = 1
            friendly = 2
            totem = 3
            guard = 4
            follower = 5
            script = 6
            insect = 7
            shopkeeper = 8
            questFriendly = 9
            healer = 10
        End Enum

        ''' <summary>
        ''' Holds one UShort map id, written NpcRec.NpcLocation from outside.
        ''' </summary>
        Public Structure NpcLocation
            Dim mapId As UShort
        End Structure

        ''' <summary>
        ''' Holds one UShort npc id, written NpcRec.NpcRequirement from outside.
        ''' </summary>
        Public Structure NpcRequirement
            Dim npcId As UShort
        End Structure
    End Structure

    ''' <summary>
    ''' Interval is a UInteger, and frame is a Byte holding 0 to 255.
    ''' </summary>
    Public Structure NpcScriptListRec
        Dim Num As UShort
        Dim Interval As UInteger
        Dim frame As Byte
        Dim Variable As String
    End Structure

    ''' <summary>
    ''' Alpha is a Byte, so it holds 0 to 255. frame and maxFrame are Bytes too.
    ''' </summary>
    Public Structure NpcTileRec
        Dim Type As Byte
        Dim Timer As Long
        Dim Pos As Vector2
        Dim Alpha As Byte
        Dim fadeOut As Boolean
        Dim frame As Byte
        Dim maxFrame As Byte
    End Structure

    ''' <summary>
    ''' Num() and Width() are separate arrays. nColor starts as transparent black.
    ''' </summary>
    Public Structure NumberRec
        Dim Num() As String
        Dim Width() As Long
        Dim Pos As Vector2
        Dim Scroll As Long
        Dim Created As Long
        Dim nColor As SFML.Graphics.Color
        Dim aMsg As String
        Dim Skin As Byte
    End Structure

    ''' <summary>
    ''' Every field except Sprite is a Long, including InUse, which is numeric rather than Boolean.
    ''' </summary>
    Public Structure ParticleRec
        Dim Type As Long
        Dim X As Long
        Dim Y As Long
        Dim Velocity As Long
        Dim InUse As Long
        Dim Sprite As Integer
        Dim timer As Long
        Dim alpha As Long
        Dim rotation As Long
        Dim size As Long
        Dim Movement As Long
    End Structure

    ''' <summary>
    ''' Member() is Nothing until sized. MemberCount is a Byte, so it holds 0 to 255.
    ''' </summary>
    Public Structure PartyRec
        Dim Leader As Integer
        Dim Member() As MemberPartyRec
        Dim MemberCount As Byte
        Dim Type As Byte
        Dim Level As Integer
        Dim Experience As Long
        Dim PartyQuest As InPartyQuestRec
        Dim shareItems As Boolean
    End Structure

    ''' <summary>
    ''' Data is a full PuzzleRec stored by value, and its Cube(,) array is shared with whatever
    ''' PuzzleRec it was copied from.
    ''' </summary>
    Public Structure PlayPuzzleRec
        Dim Data As PuzzleRec
        Dim Status As Integer
    End Structure

    ''' <summary>
    ''' Upgrade() is an array of ProfessionUpgradeRec, each with its own name(), desc() and bonus()
    ''' string arrays.
    ''' </summary>
    Public Structure ProfessionRec
        Dim Icon As UShort
        Dim Upgrade() As ProfessionUpgradeRec
    End Structure

    Public Structure ProfessionUpgradeRec
        Dim name() As String
        Dim desc() As String
        Dim bonus() As String
        Dim MaxLevel As Byte
        Dim Icon As UShort
    End Structure

    ''' <summary>
    ''' Int() starts as Nothing. Range is a Byte and Speed a UShort.
    ''' </summary>
    Public Structure ProjectilRec
        Dim Name As String
        Dim Range As Byte
        Dim Pic As UShort
        Dim Animation As UShort
        Dim Light As Boolean
        Dim Damage As Integer
        Dim Speed As UShort
        Dim Int() As Integer
    End Structure

    ''' <summary>
    ''' price is stored as a String and bonus as a UShort.
    ''' </summary>
    Public Structure PromotionGameCardRec
        Dim name As String
        Dim price As String
        Dim bonus As UShort
    End Structure

    ''' <summary>
    ''' GameCard() is Nothing until sized. PromotionRec is held by value inside ServerOptionRec.
    ''' </summary>
    Public Structure PromotionRec
        Dim Type As Byte
        Dim Item As Integer
        Dim GameCard() As PromotionGameCardRec
    End Structure

    ''' <summary>
    ''' Block, Move and Key are Booleans, while Switch and isPlayerMove are Integers.
    ''' </summary>
    Public Structure PuzzleCubeRec
        Dim Image As Integer
        Dim Block As Boolean
        Dim Move As Boolean
        Dim Key As Boolean
        Dim Switch As Integer
        Dim isPlayerMove As Integer
    End Structure

    ''' <summary>
    ''' Cube(,) is two-dimensional and Nothing until sized.
    ''' </summary>
    Public Structure PuzzleRec
        Dim Name As String
        Dim Map As Integer
        Dim Point As Vector2
        Dim Size As Vector2
        Dim SwitchImage As Integer
        Dim SwitchPos As Vector2
        Dim Cube(,) As PuzzleCubeRec
    End Structure

    Public Structure QuestLangTalkRec
        Dim Message() As String
        Dim Sprite() As Integer
    End Structure

    ''' <summary>
    ''' Lang() holds one QuestLangTalkRec per entry, each with its own Message() and Sprite()
    ''' arrays.
    ''' </summary>
    Public Structure QuestTalkRec
        Dim Name As String
        Dim Lang() As QuestLangTalkRec
    End Structure

    Public Structure RegionFogRec
        Dim Sprite As Integer
        Dim Alpha As Byte
        Dim Speed As Byte
    End Structure

    ''' <summary>
    ''' StartPoint and EndPoint are UIntegers, so neither can be negative.
    ''' </summary>
    Public Structure RegionMusicRec
        Dim name As String
        Dim loopeable As Boolean
        Dim StartPoint As UInteger
        Dim EndPoint As UInteger
        Dim inn As Boolean
    End Structure

    Public Structure RegionNightRec
        Dim Alpha As Integer
    End Structure

    ''' <summary>
    ''' name() is an array. music, fog and Night are nested structures held by value.
    ''' </summary>
    Public Structure RegionRec
        Dim name() As String
        Dim music As RegionMusicRec
        Dim fog As RegionFogRec
        Dim Sunlight As Boolean
        Dim Night As RegionNightRec
    End Structure

    ''' <summary>
    ''' Int() and reward.all() start as Nothing. reward is a nested value, so a copied ResourceRec
    ''' shares the all() array.
    ''' </summary>
    Public Structure ResourceRec
        Dim Name As String
        Dim ESName As String
        Dim SuccessMessage As String
        Dim ResourceType As Byte
        Dim ResourceImage As UShort
        Dim ExhaustedImage As UShort
        Dim toolType As Byte
        Dim toolRequired As UShort
        Dim Health As Long
        Dim RespawnTime As Integer
        Dim Walkthrough As Boolean
        Dim animation As UShort
        Dim NormalAnim As Boolean
        Dim NormalRandom As Boolean
        Dim Int() As Integer
        Dim reward As ResourceReward

        Public Structure ResourceReward
            Dim active As Boolean
            Dim all() As RewardItem

            ''' <summary>
            ''' Three UShort values, each holding 0 to 65535.
            ''' </summary>
            Public Structure RewardItem
                Dim id As UShort
                Dim value As UShort
                Dim chance As UShort
            End Structure
        End Structure
    End Structure

    ''' <summary>
    ''' Mastery has the type modPlayer.InvSlotRec. Promotion and Mastery are held by value, while
    ''' Mode() is an array.
    ''' </summary>
    Public Structure ServerOptionRec
        Dim Mode() As ServerModRec
        Dim EventItem As Integer
        Dim Demo As Boolean
        Dim Clone As Boolean
        Dim Promotion As PromotionRec
        Dim Mastery As modPlayer.InvSlotRec
    End Structure

    ''' <summary>
    ''' TradeItem() is Nothing until sized, and BuyRate and Order are Bytes.
    ''' </summary>
    Public Structure ShopRec
        Dim Name As String
        Dim BuyRate As Byte
        Dim Order As Byte
        Dim Type As Byte
        Dim TradeItem() As TradeItemRec
        Dim Pic As UShort
        Dim PriceItem As UShort
    End Structure

    Public Structure SpellAnim
        Dim spellnum As Integer
        Dim timer As Long
        Dim FramePointer As Long
    End Structure

    ''' <summary>
    ''' Int() and Bool() start as Nothing. X, Y, Range, AoE and MaxMob are Bytes, so each holds 0 to
    ''' 255.
    ''' </summary>
    Public Structure SpellRec
        Dim Name As String
        Dim ESName As String
        Dim Desc As String
        Dim Type As Byte
        Dim Stat As Byte
        Dim Cases As Byte
        Dim Frame As Byte
        Dim BuffType As Byte
        Dim ElementBased As Boolean
        Dim ClassBasic As Boolean
        Dim CastWalking As Boolean
        Dim Vital As Integer
        Dim Icon As UShort
        Dim AccessReq As Byte
        Dim ClassReq As Byte
        Dim LevelReq As UShort
        Dim HPCost As UShort
        Dim MPCost As UShort
        Dim Map As UShort
        Dim Dir As Byte
        Dim X As Byte
        Dim Y As Byte
        Dim Range As Byte
        Dim AoE As Byte
        Dim MaxMob As Byte
        Dim IsAoE As Boolean
        Dim CastAnim As UShort
        Dim SpellAnim As UShort
        Dim StunDuration As UShort
        Dim CastTime As UShort
        Dim Duration As UShort
        Dim CDTime As UShort
        Dim Interval As UShort
        Dim NextRank As UShort
        Dim NextUses As Integer
        Dim Int() As Integer
        Dim Bool() As Boolean
    End Structure

    ''' <summary>
    ''' Four Long fields and no arrays, so a copy is complete.
    ''' </summary>
    Public Structure StepsRec
        Dim Sprite As Long
        Dim timer As Long
        Dim X As Long
        Dim Y As Long
    End Structure

    ''' <summary>
    ''' FontColor starts as transparent black. dY is an Integer while Created is a Long.
    ''' </summary>
    Public Structure TaskMsgRec
        Dim Msg As String
        Dim FontColor As SFML.Graphics.Color
        Dim Created As Long
        Dim dY As Integer
    End Structure

    ''' <summary>
    ''' Color starts as transparent black until assigned.
    ''' </summary>
    Public Structure TextureBox
        Dim Sprite As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim pos As Vector2
        Dim Color As SFML.Graphics.Color
    End Structure

    ''' <summary>
    ''' One map cell. Data4 is a String beside three Integer data fields, and Temp is a nested
    ''' value.
    ''' </summary>
    Public Structure TileRec
        Dim Type As Byte
        Dim Data1 As Integer
        Dim Data2 As Integer
        Dim Data3 As Integer
        Dim Data4 As String
        Dim DirBlock As Byte
        Dim Topo As Integer
        Dim DataTopo1 As Integer
        Dim Temp As TileTempRec
    End Structure

    ''' <summary>
    ''' resourceIndex is a Byte, so it holds 0 to 255.
    ''' </summary>
    Public Structure TileTempRec
        Dim resourceIndex As Byte
    End Structure

    Public Structure TradeItemHaircutRec
        Dim Sprite As UShort
        Dim Color As SFML.Graphics.Color
    End Structure

    ''' <summary>
    ''' ItemValue and CostValue are UIntegers, while RequiredVar is a Long. Haircut is a nested
    ''' value.
    ''' </summary>
    Public Structure TradeItemRec
        Dim Item As UShort
        Dim CostItem As UShort
        Dim RequiredVar As Long
        Dim ItemValue As UInteger
        Dim CostValue As UInteger
        Dim Haircut As TradeItemHaircutRec
    End Structure

    Public Structure WeakThanRec
        Dim type As UShort
        Dim value As UShort
    End Structure

    ''' <summary>
    ''' Num is an Integer and Status a Byte.
    ''' </summary>
    Public Structure WorldMapRec
        Dim Num As Integer
        Dim Status As Byte
    End Structure

    ''' <summary>
    ''' Map() is Nothing until sized. Files and Column are Bytes.
    ''' </summary>
    Public Structure WorldRec
        Dim Name As String
        Dim Sprite As Integer
        Dim sizeX As Integer
        Dim sizeY As Integer
        Dim offsetX As Integer
        Dim offsetY As Integer
        Dim Files As Byte
        Dim Column As Byte
        Dim Map() As WorldMapRec
    End Structure

    ''' <summary>
    ''' The selection fields are indexes, and Sprite(), Hair() and HairTint() are arrays that start
    ''' as Nothing.
    ''' </summary>
    Public Structure createCharRec
        Dim ClassSelect As Integer
        Dim SexSelect As Byte
        Dim HairSelect As Integer
        Dim SpriteSelect As Integer
        Dim HairTintSelect As Integer
        Dim Sprite() As createCharSpriteRec
        Dim Hair() As createCharSpriteRec
        Dim HairTint() As SFML.Graphics.Color
    End Structure

    ''' <summary>
    ''' Four Integer fields, matching the last four fields of ClassSpriteRec in name and type.
    ''' </summary>
    Public Structure createCharSpriteRec
        Dim Male As Integer
        Dim Female As Integer
        Dim MFace As Integer
        Dim FFace As Integer
    End Structure

    ''' <summary>
    ''' The fields are declared in the order top, left, right, bottom, so positional code must
    ''' follow that order.
    ''' </summary>
    Public Structure newRECT
        Dim top As Integer
        Dim left As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure
End Module
