' Declares the enumerations and record layouts the game editors share. These are the codes for
' admin tasks and the list of editor kinds. They also cover per-editor state made of a selected
' index and changed flags, quest text per language, and random item tables.
Imports ORPGClient.Enums
Imports ORPGClient.Core
Imports ORPGClient.Logic
Imports ORPGClient.Methods
Imports ORPGClient.Types
Imports ORPGClient.Core.Automatization

Partial Module modGameEditors

    Public Enum AdminTask
        WarpTo
        Shop
        Heal
        Kill
        Earthquake
        WarpMap
        Mute
        Time
        CloneEvent
        Jail
        WarpMeTo
        WarpToMe
        remove_Item
        ''' <summary>
        ''' GoTo and Bring reuse the values of WarpMeTo (10) and WarpToMe (11), so either name
        ''' selects the same task.
        ''' </summary>
        [GoTo] = WarpMeTo
        Bring = WarpToMe
    End Enum

    Public Structure EditorDataRec
        Dim Index As Integer
        ''' <summary>
        ''' Left unsized here, so it has to be ReDim'd before any flag is read or set.
        ''' </summary>
        Dim Changed() As Boolean
    End Structure

    ''' <summary>
    ''' Kinds are numbered from 1 up to lighting at 45. Count is 46, one past the last kind, so
    ''' looping from 1 to count - 1 visits every kind.
    ''' </summary>
    Public Enum EditorEnum
        item = 1
        npc
        skill
        shop
        resource
        animation
        quest
        projectile
        mapmoral
        frame
        card
        map
        craft
        mapmole
        ui
        condition
        npcdialogue
        language
        mapanimation
        [event]
        puzzle
        [class]
        level
        travel
        combo
        element
        partyquest
        achievement
        cashshop
        coupon
        forge
        font
        worldmap
        dailycheck
        emoticon
        OXQuestion
        profession
        RandomItem
        banlist
        pins
        monthly
        gamecard
        contentguide
        minigame
        lighting
        count
    End Enum

    Public Structure LangQuestDialogueRec
        Dim StartText As String
        Dim EndText As String
    End Structure

    ''' <summary>
    ''' Private, so only code inside modGameEditors can use this layout.
    ''' </summary>
    Private Structure LangQuestRec
        Dim QuestHelp As String
        Dim Dialogue() As LangQuestDialogueRec
    End Structure

    Public Structure RandomItemListRec
        Dim num As UShort
        Dim value As UShort
        Dim luck As Byte
    End Structure

    Public Structure RandomItemRec
        Dim name As String
        Dim classBased As Boolean
        Dim item() As RandomItemListRec
    End Structure

End Module
