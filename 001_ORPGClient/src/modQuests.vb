' Holds the client's quest definitions and the helpers that read them: task-type codes, player
' status values, and the Quest table with a parallel change flag per entry. Each TaskRec moves
' itself into or out of a ByteBuffer through Packet, which passes every field to CheckPacket in
' one fixed order. The lookup functions work on that table: they pick a display name by language,
' find a quest number by name, and read the player's status for a quest from PlayerQuest.
' getQuestTaskDialog reads a task's order code and builds one of several phrasings from the names
' of the NPCs, items, resources, recipes or spells the task refers to.
Option Explicit On
Module modQuests
    'Types
    Public Const MAX_QUEST_TASKS As Byte = 10 '[1 hasta 5000] Número de tareas que puede albergar una misión
    Public Const MAX_TASKS_VARIETY As Byte = 10 '[Debe ser igual a MAX_QUEST_TASK] Número de tareas a mostrar en la interfaz de dialogo
    Public Const MAX_QUESTS As UShort = 255 '[Debe ser inferior a 5000] Número máximo de misiones que el juego puede aceptar simultáneamente
    Public Const MaxQuestLog As Byte = 6 '[Debe ser inferior a MAX_QUESTS] Número máximo de misiones en exhibición
    Public Const MaxQuests_ITEMS As Byte = 10 '[Debe ser inferior a MAX_ITEMS]
    ''' <summary>
    ''' Packet loops SpellReward from 0 to this value, so each task carries three spell reward slots
    ''' (0, 1 and 2).
    ''' </summary>
    Public Const MAX_TASK_SPELLREWARD As Byte = 2

    ''' <summary>
    ''' The values are stored in TaskRec.order and matched by getQuestTaskDialog. Values 1 to 25 are
    ''' numerically equal to the QUEST_TYPE_ constants below, so a Byte type code can be compared
    ''' with either set.
    ''' </summary>
    Public Enum QuestTaskType
        none = 0            'none
        mobHunt = 1         'Matar NPC
        gather = 2          'Conseguir items del suelo
        talk = 3            'Los NPC´s conocen la misión y el Jugador tiene que hablar con el NPC objetivo
        reach = 4           'Llegar a un punto del mapa
        gatherTo = 5        'Conseguir items del suelo e informarle al NPC objetivo
        kill = 6            'Matar al pueblo (NPC´s marcados como Owner = Pueblo Objetivo)
        resource = 7        'Minar/Cortar/Pescar X veces
        gett = 8            'Conseguir item de la tienda
        buy = 9             'Comprar en tienda
        walk = 10           'Caminar x millas
        level = 11          'Conseguir nivel X
        craft = 12          'Craftear item
        spell = 13          'Usar la/s habilidad/es
        ptyQuest = 14       'Necesita la Cabeza de la Party intervenir
        digging = 15        'Digear 'x' número de veces
        ptyLevel = 16       'Que la Party Lea el nivel X
        mobCard = 17        'Matar un NPC pillándole su carta
        use = 18            'Usar un objeto del inventario
        sell = 19           'Vender items (No usar aún, es un copy-paste de buy)
        condition = 20      'Cumplir con los requerimientos del evento para avanzar a la siguiente misión
        fishing = 21        'Pescar con éxito un item acuático
        mobCatch = 22       'Capturar el monstruo y acercarlo a una posición
        investigate = 23    'Investigar lo sucedido en el mapa (Requiere de un item especial para usar el botón de investigación)
        forge = 24          'Crear o Fusionar un item
        mannequin = 25      'Poner items en el Mannequin
        build = 26          'Construir una cosa
        fill = 27
        IsItem = 28
        ReadStory = 29
        GuildJoin = 30
        ''' <summary>
        ''' This alias has the same value as level (11), so a Select Case on either name matches the
        ''' same tasks.
        ''' </summary>
        LevelgreaterX = level
    End Enum

    ''' <summary>
    ''' These constants pair one to one with QuestTaskType 1 to 25. For example, QUEST_TYPE_GOSLAY =
    ''' 1 = mobHunt and QUEST_TYPE_MANNEQUIN = 25 = mannequin.
    ''' </summary>
    Public Const QUEST_TYPE_GOSLAY As Byte = 1
    Public Const QUEST_TYPE_GOGATHER As Byte = 2
    Public Const QUEST_TYPE_GOTALK As Byte = 3
    Public Const QUEST_TYPE_GOREACH As Byte = 4
    Public Const QUEST_TYPE_GOGIVE As Byte = 5
    Public Const QUEST_TYPE_GOKILL As Byte = 6
    Public Const QUEST_TYPE_GOTRAIN As Byte = 7
    Public Const QUEST_TYPE_GOGET As Byte = 8
    Public Const QUEST_TYPE_GOBUY As Byte = 9
    Public Const QUEST_TYPE_GOWALK As Byte = 10
    Public Const QUEST_TYPE_GOLEVEL As Byte = 11
    Public Const QUEST_TYPE_GOCRAFT As Byte = 12
    Public Const QUEST_TYPE_GOSPELL As Byte = 13
    Public Const QUEST_TYPE_GOPARTYQUEST As Byte = 14
    Public Const QUEST_TYPE_GODRILL As Byte = 15
    Public Const QUEST_TYPE_GOPARTYLEVEL As Byte = 16
    Public Const QUEST_TYPE_GETCARD As Byte = 17
    Public Const QUEST_TYPE_USEITEM As Byte = 18
    Public Const QUEST_TYPE_GOSELL As Byte = 19
    Public Const QUEST_TYPE_GOEVENT As Byte = 20
    Public Const QUEST_TYPE_GOFISHING As Byte = 21
    Public Const QUEST_TYPE_GOCATCH As Byte = 22
    Public Const QUEST_TYPE_GOINVESTIGATE As Byte = 23
    Public Const QUEST_TYPE_GOFORGE As Byte = 24
    Public Const QUEST_TYPE_MANNEQUIN As Byte = 25

    Public Const QUEST_ITEM_REQUIRE As Byte = 1
    Public Const QUEST_ITEM_TAKE As Byte = 2
    Public Const QUEST_ITEM_GIVE As Byte = 3
    Public Const QUEST_ITEM_REWARD As Byte = 4
    Public Const QUEST_ITEM_TAKETASK As Byte = 5

    ''' <summary>
    ''' These values are held in PlayerQuest(n).Status. QuestInProgress accepts only 1, while
    ''' QuestCompleted accepts both 2 and 3.
    ''' </summary>
    Public Const QUEST_NOT_STARTED As Byte = 0
    Public Const QUEST_STARTED As Byte = 1
    Public Const QUEST_COMPLETED As Byte = 2
    Public Const QUEST_COMPLETED_BUT As Byte = 3

    Public AvailableQuestCount As UShort

    Public questInvestigation As Boolean

    ''' <summary>
    ''' Both arrays have an upper bound of MAX_QUESTS, which gives indices 0 to 255. The lookup
    ''' helpers only use 1 to MAX_QUESTS, so slot 0 is never returned by GetQuestNum or tested for
    ''' status.
    ''' </summary>
    Public Quest(MAX_QUESTS) As QuestRec
    Public Quest_Changed(MAX_QUESTS) As Boolean

    Public Structure QuestGiveItemRec
        Dim Item As Long
        Dim Value As Long
    End Structure

    Public Structure QuestRewardItemRec
        Dim Item As UShort
        Dim Value As UShort
        Dim Classes As Byte
        Dim Type As Byte
        Dim Task As Byte
    End Structure

    Public Structure QuestRequiredItemRec
        Dim Item As Long
        Dim Value As Long
    End Structure

    Public Structure QuestTakeItemRec
        Dim Item As Long
        Dim Value As Long
    End Structure

    ''' <summary>
    ''' Sprite, StartQuote, EndQuote, SpellReward and Int are declared without a size. Packet
    ''' indexes Sprite and the quotes at 0 and 1, SpellReward at 0 to MAX_TASK_SPELLREWARD, and Int
    ''' at 1 to 3, so those arrays must be allocated to at least those bounds before Packet runs, or
    ''' the indexing throws.
    ''' </summary>
    Public Structure TaskRec
        Dim order As Byte
        Dim npc As UShort
        Dim PartyQuest As UShort
        Dim Item As UShort
        Dim Map As UShort
        Dim Resource As UShort
        Dim Recipe As UShort
        Dim Tutorial As UShort
        Dim SpellUse As UShort
        Dim Amount As ULong
        Dim QuestEnd As Boolean
        Dim AutoComplete As Boolean
        Dim Image As UShort
        Dim Sprite() As UShort
        Dim ImageVec As Vector2
        Dim StartQuote() As String
        Dim EndQuote() As String
        Dim TaskLog As String
        Dim RewardEXP As Long
        Dim SpellReward() As UShort
        Dim RewardRecipe As UShort
        Dim RewardVariable As UShort
        Dim RewardCalavera As Long
        Dim ElementReward As Byte
        Dim Int() As Integer
        Dim reward As RewardRec

        ''' <summary>
        ''' Every field goes through CheckPacket with the same buffer and sendpacket flag, in one
        ''' fixed sequence whichever way the flag is set. That sequence is the task's byte layout in
        ''' the buffer, so inserting, removing or moving a call shifts every field after it.
        ''' </summary>
        Public Sub Packet(buffer As ByteBuffer, sendpacket As Boolean)
            CheckPacket(buffer, Amount, sendpacket)
            CheckPacket(buffer, Item, sendpacket)
            CheckPacket(buffer, Map, sendpacket)
            CheckPacket(buffer, npc, sendpacket)
            CheckPacket(buffer, PartyQuest, sendpacket)
            CheckPacket(buffer, order, sendpacket)
            CheckPacket(buffer, QuestEnd, sendpacket)
            CheckPacket(buffer, QuestEnd, sendpacket)
            CheckPacket(buffer, Resource, sendpacket)
            CheckPacket(buffer, Recipe, sendpacket)
            ' A Nothing string is replaced with "" before it reaches CheckPacket, so the string
            ' passed is never Nothing.
            If String.IsNullOrEmpty(TaskLog) Then TaskLog = ""
            CheckPacket(buffer, TaskLog, sendpacket)
            CheckPacket(buffer, RewardEXP, sendpacket)
            For i As Integer = 0 To MAX_TASK_SPELLREWARD
                CheckPacket(buffer, SpellReward(i), sendpacket)
            Next
            CheckPacket(buffer, SpellUse, sendpacket)
            CheckPacket(buffer, Tutorial, sendpacket)
            CheckPacket(buffer, RewardRecipe, sendpacket)
            CheckPacket(buffer, RewardVariable, sendpacket)
            CheckPacket(buffer, RewardCalavera, sendpacket)
            If IsNothing(ImageVec) Then ImageVec = New Vector2(0, 0)
            CheckPacket(buffer, Image, sendpacket)
            CheckPacket(buffer, ImageVec, sendpacket)
            CheckPacket(buffer, AutoComplete, sendpacket)
            CheckPacket(buffer, ElementReward, sendpacket)

            ' The two slots are interleaved per index: StartQuote(0), EndQuote(0), Sprite(0), then
            ' the same three fields for index 1. Each quote is also defaulted to "" when it is
            ' Nothing.
            For i As Integer = 0 To 1
                If String.IsNullOrEmpty(StartQuote(i)) Then StartQuote(i) = ""
                If String.IsNullOrEmpty(EndQuote(i)) Then EndQuote(i) = ""
                CheckPacket(buffer, StartQuote(i), sendpacket)
                CheckPacket(buffer, EndQuote(i), sendpacket)
                CheckPacket(buffer, Sprite(i), sendpacket)
            Next

            ' Only indices 1 to 3 of Int take part in the layout, and index 0 is skipped.
            For i As Integer = 1 To 3
                CheckPacket(buffer, Int(i), sendpacket)
            Next
            ' The warp reward, map number first and then position, is always the last part of a
            ' task's layout.
            CheckPacket(buffer, reward.warp.mapnum, sendpacket)
            If IsNothing(reward.warp.position) Then reward.warp.position = New Vector2(0, 0)
            CheckPacket(buffer, reward.warp.position, sendpacket)
        End Sub

        Public Structure RewardRec
            Dim warp As WarpRec
        End Structure

        Public Structure WarpRec
            Dim mapnum As UShort
            Dim position As Vector2
        End Structure
    End Structure

    ''' <summary>
    ''' Story, RequiredClass, Item, Task and Bool are also unsized here and have to be allocated
    ''' before any code indexes them.
    ''' </summary>
    Public Structure QuestRec
        Dim Name As String
        Dim ESName As String
        Dim QuestLog As String
        Dim Story() As String
        Dim Repeat As Boolean
        Dim RequiredCompleteQuest As Boolean
        Dim Status As Boolean
        Dim Owner As UShort
        Dim QuestAtEnd As UShort
        Dim Type As Byte
        Dim Promotion As Byte
        Dim RequiredLevel As UShort
        Dim RequiredQuest As UShort
        Dim RequiredClass() As Byte
        Dim Item() As QuestRewardItemRec
        Dim Task() As TaskRec
        Dim Bool() As Boolean
    End Structure

    ''' <summary>
    ''' A Spanish name is returned only when Options.Lang is "ES" and ESName is neither empty nor
    ''' the placeholder "Vacio.". Every other case, including all other languages, falls through to
    ''' Name.
    ''' </summary>
    Function GetQuestName(QuestNum As Integer) As String
        Select Case Options.Lang
            Case "ES"
                If Quest(QuestNum).ESName = "" OrElse Quest(QuestNum).ESName = "Vacio." Then
                    Return Quest(QuestNum).Name
                Else
                    Return Quest(QuestNum).ESName
                End If
        End Select
        Return Quest(QuestNum).Name
    End Function

    ''' <summary>
    ''' A number outside 1 to MAX_QUESTS returns False before PlayerQuest is touched. For example, 0
    ''' or 256 gives False with no index error. Inside the range, only status QUEST_STARTED (1)
    ''' gives True.
    ''' </summary>
    Public Function QuestInProgress(questnum As Long) As Boolean
        Dim result As Boolean = False
        If questnum < 1 Or questnum > MAX_QUESTS Then Return result
        If PlayerQuest(questnum).Status = QUEST_STARTED Then result = True
        Return result
    End Function

    ''' <summary>
    ''' Inside the range, status 2 or 3 gives True. Status 0 or 1, or a number out of range such as
    ''' 300, gives False.
    ''' </summary>
    Public Function QuestCompleted(questnum As Long) As Boolean
        Dim result As Boolean = False
        If questnum < 1 Or questnum > MAX_QUESTS Then Return result
        If PlayerQuest(questnum).Status = QUEST_COMPLETED _
            Or PlayerQuest(questnum).Status = QUEST_COMPLETED_BUT Then result = True
        Return result
    End Function

    ''' <summary>
    ''' Scans quests 1 to MAX_QUESTS, comparing trimmed names, and stops at the first match.
    ''' Duplicate names therefore resolve to the lowest number, and 0 is returned when nothing
    ''' matches.
    ''' </summary>
    Public Function GetQuestNum(QuestName As String) As UShort
        GetQuestNum = 0

        For i As Long = 1 To MAX_QUESTS
            If Trim(Quest(i).Name) = Trim(QuestName) Then
                GetQuestNum = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' QuestTask.x selects the quest and QuestTask.y selects the task within it. Value selects
    ''' which phrasing to return. The names are read from the modTypes and Crafting tables using the
    ''' task's npc, Item, Resource, Recipe or SpellUse index.
    ''' </summary>
    Function getQuestTaskDialog(QuestTask As Vector2, Value As Integer) As String
        Dim result As String = ""
        Dim dialog() As String
        Dim npcName As String = ""
        Dim resourceName As String = ""
        Dim itemName As String = ""
        Dim recipeName As String = ""
        Dim map As String = ""
        Dim amount As String = ""
        Dim spellName As String = ""
        ' If order matches no Case (for example none, fishing or forge), dialog keeps this array
        ' of 11 unset entries. Value is then only clamped to 0 to 10, and the function returns
        ' Nothing rather than a phrase.
        ReDim dialog(MAX_TASKS_VARIETY)

        ' The Vector2 components are converted implicitly to array indices here, because this
        ' module does not use Option Strict.
        With Quest(QuestTask.x).Task(QuestTask.y)

            Select Case .order
                Case QuestTaskType.mobHunt
                    npcName = modTypes.Npc(.npc).name
                    dialog = {"Ve y derrota a los " & npcName,
                              "Aniquila unos cuantos " & npcName,
                              "Sal de caza y derrota a unos " & npcName,
                              "Lucha contra unos " & npcName}
                Case QuestTaskType.gather
                    itemName = modTypes.Item(.Item).Name
                    dialog = {"Ve y traeme " & itemName & " para completar la misión.",
                              "Consigue unos " & itemName & ", sé que podras encontrarlos pronto.",
                              "Explora un poco y consigueme " & itemName}
                Case QuestTaskType.talk
                    npcName = modTypes.Npc(.npc).name
                    dialog = {"Ve y habla con " & npcName & " para saber más al respecto",
                              "Habla con " & npcName & ", así podrás terminar la misión",
                              npcName & " tiene algo que decirte, buscal@ y sabrás más"}
                Case QuestTaskType.reach
                    ' For reach tasks the place name shown is the task's TaskLog text, not a
                    ' lookup in a map table.
                    map = .TaskLog
                    dialog = {"Date una vuelta por " & map,
                              "Explora los rincones de " & map & " para completar la misión",
                              "Dirigete a " & map & " para completar la misión"}
                Case QuestTaskType.gatherTo
                    npcName = modTypes.Npc(.npc).name
                    itemName = modTypes.Item(.Item).Name
                    dialog = {"Ve y entregale a " & npcName & " unos " & itemName,
                              "Consigue unos " & itemName & " y daselos a " & npcName,
                              "Sal de caza y traele a " & npcName & " unos " & itemName,
                              "Llevale a " & npcName & " unos " & itemName}
                Case QuestTaskType.kill
                    dialog = {"En construcción"}
                Case QuestTaskType.resource
                    resourceName = modTypes.Resource(.Resource).Name
                    dialog = {"Busca " & resourceName & " en los mapas y entrena con ellos.",
                              "Te he dado una imágen de referencia de los " & resourceName & " guiate y entrena con ellos"}
                Case QuestTaskType.gett
                    dialog = {"En construcción"}
                Case QuestTaskType.buy
                    dialog = {"En construcción"}
                Case QuestTaskType.walk
                    ' Amount is a ULong and is inserted as its decimal text. For example, 5 gives
                    ' "camina unas 5 millas".
                    amount = CStr(.Amount)
                    dialog = {"Toma aire y camina unas " & amount & " millas", "Debes caminar " & amount & " millas, para poder completar la misión."}
                Case QuestTaskType.level
                    amount = CStr(.Amount)
                    dialog = {"Debes subir a nivel " & amount & " para terminar esta misión.",
                              "Entrena y sube a nivel " & amount & " para completar la misión."}
                Case QuestTaskType.craft
                    recipeName = Crafting(.Recipe).Name
                    amount = CStr(.Amount)
                    dialog = {"Crea al menos " & amount & " veces la receta " & recipeName & " para completar la misión.",
                              "Craftea la receta " & recipeName & " unas " & amount & " veces para concluir."}
                Case QuestTaskType.spell
                    spellName = modTypes.Spell(.SpellUse).Name
                    amount = CStr(.Amount)
                    dialog = {"Usa tu habilidad " & spellName & " al menos " & amount & " veces.",
                              "Practica con tu habilidad " & spellName & " al menos " & amount & " veces para poder concluir."}
                Case QuestTaskType.ptyQuest
                    dialog = {"En construcción"}
                Case QuestTaskType.digging
                    amount = CStr(.Amount)
                    dialog = {"Debes excavar y tener éxito al menos " & amount & " veces para completar la misión.",
                              "Excava junto a tu ayudante " & amount & " veces, recuerda que deben encontrar al menos un objeto para que la excavación cuente."}
                Case QuestTaskType.ptyLevel
                    amount = CStr(.Amount)
                    dialog = {"Es momento de subir de nivel una Party a " & amount,
                              "Sube a nivel " & amount & " una party con tus amigos.",
                              "Haz que una party sea nivel " & amount & " para completar la misión."}
                Case QuestTaskType.mobCard
                    npcName = modTypes.Npc(.npc).name
                    dialog = {"Investiga y consigue la carta de " & npcName & ", derrota a cuantos " & npcName & " sean necesarios para obtenerla.",
                              "Derrota a los " & npcName & " y consigue su preciada carta.",
                              "Requiero la carta de " & npcName & ", consiguela cuanto antes mejor."}
                Case QuestTaskType.use
                    itemName = modTypes.Item(.Item).Name
                    amount = CStr(.Amount)
                    dialog = {"Para completar esta misión debes usar al menos " & amount & " veces el siguiente consumible: " & itemName,
                              "Usa " & amount & " veces las " & itemName & " para completar la misión."}
            End Select
            ' An out-of-range choice falls back to the first phrasing. For example, mobHunt has
            ' four entries (0 to 3), so Value 7 becomes 0, while a single-entry case such as kill
            ' always returns entry 0.
            If Value < 0 OrElse Value > UBound(dialog) Then Value = 0
            result = dialog(Value)
        End With

        Return result
    End Function

End Module
