' Groups the local player's friend, hotbar and status-flag records, and decides through CanWalk
' whether enough time has passed since the last step. The nested structures are plain data, and
' CharFriendsCharacter and CharBuffs can be reset with Clear.
Imports SFML.Graphics
Imports SFML.System

Public Structure PlayerLocal
    ''//Our local collections

    Public friends As CharFriends
    Public hotbar As CharHotbar
    Public buffs As CharBuffs

    ''' <summary>
    ''' The step interval is 0.2 s while mounted or with speedUp, otherwise 0.25 s. Elapsed
    ''' milliseconds since walkDelta become seconds, so 220 ms allows a step only in the faster
    ''' case.
    ''' </summary>
    Public Function CanWalk() As Boolean
        Dim attackSpeed As Double = IIf(Player(MyIndex).Temp.mount > 0 Or Player(MyIndex).BuffsEffect.speedUp, 0.2, 0.25)
        Dim WalkTimer As Double = (GetTickCount() - walkDelta) / 1000

        Return Not WalkTimer < attackSpeed

    End Function

#Region "Sub Structures"
    Public Structure CharFriends
        Public allFriends() As CharFriendsCharacter
        Public blacklist() As CharFriendsBlackList

        Public Structure CharFriendsCharacter
            Dim [date] As String
            Dim name As String
            Dim [class] As Byte
            Dim sex As Byte
            Dim sprite As UInt16
            Dim hair As UInt16
            Dim hairColor As Color
            Dim paperdoll() As Paperdoll
            Dim status As Boolean

            Public Sub Clear()
                ' Stores today's date with no time part; [date] is a String, so the Date is
                ' converted to text on assignment.
                [date] = New Date(Now.Year, Now.Month, Now.Day)
                name = ""
                sex = 0
                [class] = 0
                sprite = 0
                hair = 0
                hairColor = Nothing
                ' Seventeen entries, indices 0 to 16.
                ReDim paperdoll(16)
                status = False
            End Sub
        End Structure

        Public Structure CharFriendsBlackList
            Dim name As String
        End Structure
    End Structure

    Public Structure CharHotbar
        Public allHotbar() As Hotbar
        Public selected As Byte

        Public Structure Hotbar
            Public slot As UInt16
            Public type As HotbarSlotType

            Enum HotbarSlotType
                none
                inventory
                spell
            End Enum
        End Structure
    End Structure

    Public Structure CharBuffs
        Public confused As Boolean
        Public blindness As Boolean
        Public muted As Boolean
        Public tired As Boolean

        Public Sub Clear()
            confused = False
            blindness = False
            muted = False
            tired = False
        End Sub
    End Structure
#End Region
End Structure
