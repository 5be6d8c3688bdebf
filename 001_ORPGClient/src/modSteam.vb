' Starts the Steamworks.NET API and reports Steam achievements. InitSteam must succeed first,
' because it sets IsSteam, which GiveAchievement checks along with the app name and a running
' Steam client before touching any stats. GiveAchievement either unlocks an achievement directly
' or, when given a stat name, increments that stat and unlocks only once a per-achievement
' threshold is met.
Imports Steamworks

Module modSteam

    Public IsSteam As Boolean

    ''' <summary>
    ''' Returns False with a message in Result at the first failed step: Steam not running, Init
    ''' failing, a missing native DLL, or the Packsize and DllCheck self-tests.
    ''' </summary>
    Public Function InitSteam(ByRef Result As String) As Boolean
        Try
            If Not SteamAPI.IsSteamRunning Then
                Result = "Please run DarkStory from Steam launcher"
                Return False
            End If

            IsSteam = SteamAPI.Init()

            If Not IsSteam Then
                Result = "Steam failed!"
                Return False
            End If

        Catch ex As DllNotFoundException
            Result = GetExceptionInfo(ex, "", False).ToString
            Return False
        End Try

        ' The self-tests run only after Init has succeeded; exception types other than
        ' DllNotFoundException are not caught and reach the caller.
        If Not Packsize.Test() Then
            Result = ("Failed to initalize Steamworks.NET")
            Return False
        End If

        If Not DllCheck.Test() Then
            Result = ("You're using the wrong dlls for this platform!")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Item1 is the achievement name and Item2 an optional stat name to increment.
    ''' </summary>
    Public Sub GiveAchievement(ByVal steamAchievement As Tuple(Of String, String))
        Try
            If Not ClientData.AppName = "steam" Then Exit Sub
            If Not SteamAPI.IsSteamRunning Then Exit Sub
            If Not IsSteam Then Exit Sub

            Dim userValue As Integer
            Dim isAchieved As Boolean = False
            Dim giveSteamAchievement As Boolean = True

            If Not String.IsNullOrEmpty(steamAchievement.Item2) Then
                giveSteamAchievement = False

                ' Each call adds one to the stat, and its new value userValue + 1 is tested
                ' against the thresholds below.
                SteamUserStats.GetStat(steamAchievement.Item2, userValue)
                SteamUserStats.SetStat(steamAchievement.Item2, userValue + 1)

                ' Stat-backed achievements not listed here still have their stat incremented, but
                ' this call never unlocks them.
                Select Case steamAchievement.Item1
                    Case "AW_DEATH"
                        If userValue + 1 >= 500 Then giveSteamAchievement = True
                    Case "AW_MONSTERKILL"
                        ' Monster kills are tiered: until AW_MONSTERKILL10K is held, 10,000
                        ' unlocks it, and after that 100,000 unlocks AW_MONSTERKILL100K; a stat at
                        ' 9,999 becomes 10,000 and unlocks the 10K tier.
                        SteamUserStats.GetAchievement("AW_MONSTERKILL10K", isAchieved)
                        If isAchieved Then
                            If userValue + 1 >= 100000 Then
                                steamAchievement = New Tuple(Of String, String)("AW_MONSTERKILL100K", steamAchievement.Item2)
                                giveSteamAchievement = True
                            End If
                        Else
                            If userValue + 1 >= 10000 Then
                                steamAchievement = New Tuple(Of String, String)("AW_MONSTERKILL10K", steamAchievement.Item2)
                                giveSteamAchievement = True
                            End If
                        End If
                    Case "AW_GUMBYKILL100K"
                        If userValue + 1 >= 100000 Then giveSteamAchievement = True
                    Case "AW_QUESTCOMPLETE"
                        If userValue + 1 >= 100 Then giveSteamAchievement = True
                End Select
            End If
            isAchieved = False

            ' Achievements already held are left alone, and an empty name unlocks nothing.
            If giveSteamAchievement And Not String.IsNullOrEmpty(steamAchievement.Item1) Then
                SteamUserStats.GetAchievement(steamAchievement.Item1, isAchieved)
                If Not isAchieved Then
                    SteamUserStats.SetAchievement(steamAchievement.Item1)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "Achievement Issue", False)
        End Try
    End Sub

End Module
