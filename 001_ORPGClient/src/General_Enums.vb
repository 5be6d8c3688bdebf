Module General_Enums
#Region "Moderator Stuff"
#End Region
#Region "RTrim"
    ''' <summary>
    ''' Trims both ends, then pads NumS spaces on the left; ("ab ", 2) gives "  ab".
    ''' </summary>
    Public Function SpaceFromLeft(Str As String, NumS As Int32) As String
        Str = Space(NumS) + Str.Trim()
        Return Str
    End Function
#End Region
#Region "Mod Funcs"
    ''' <summary>
    ''' Returns Nothing when index matches no Mod_Symbols member.
    ''' </summary>
    Public Function GetModString(index as Integer) as String
        Return System.Enum.GetName(GetType(Mod_Symbols), CType(index, Mod_Symbols))
    End Function
#End Region
    '#### EQUIPMENT ENUMS #######
    Public Enum MapLoadType As Byte 'Map loading methods 2008 Client only.
        ''' <summary>
        ''' Later members count up from 1, so mlRespawnLoad is 4.
        ''' </summary>
        mlTimeless = 1   'Map independent of time
        mlOpeningTime    'Map is always loaded
        mlClosingTime    'Map is only loaded if the player is in it.
        mlRespawnLoad    'Load map independent of player or time.
    End Enum
    Public Enum IconSlots As Byte
        None = 0
        Pet
        Raise
        Trade
        Trigger
        Pvp
        Curse
        BloodMade
        Frenzy
        Domination
        MassCombat
        Disable
    End Enum

End Module
'network
