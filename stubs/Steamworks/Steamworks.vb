' Stand-in for Steamworks.NET (namespace Steamworks): the Steam client is never running here, so
' every call answers that plainly (False, 0, not achieved).

Namespace Steamworks

    Public Structure CSteamID
        Public m_SteamID As ULong
    End Structure

    Public NotInheritable Class SteamAPI
        Private Sub New()
        End Sub

        Public Shared Function IsSteamRunning() As Boolean
            Return False
        End Function

        Public Shared Function Init() As Boolean
            Return False
        End Function
    End Class

    Public NotInheritable Class Packsize
        Private Sub New()
        End Sub

        Public Shared Function Test() As Boolean
            Return False
        End Function
    End Class

    Public NotInheritable Class DllCheck
        Private Sub New()
        End Sub

        Public Shared Function Test() As Boolean
            Return False
        End Function
    End Class

    Public NotInheritable Class SteamUser
        Private Sub New()
        End Sub

        Public Shared Function GetSteamID() As CSteamID
            Return New CSteamID()
        End Function
    End Class

    Public NotInheritable Class SteamUserStats
        Private Sub New()
        End Sub

        Public Shared Function GetStat(pchName As String, ByRef pData As Integer) As Boolean
            pData = 0
            Return False
        End Function

        Public Shared Function SetStat(pchName As String, nData As Integer) As Boolean
            Return False
        End Function

        Public Shared Function GetAchievement(pchName As String, ByRef pbAchieved As Boolean) As Boolean
            pbAchieved = False
            Return False
        End Function

        Public Shared Function SetAchievement(pchName As String) As Boolean
            Return False
        End Function
    End Class

End Namespace
