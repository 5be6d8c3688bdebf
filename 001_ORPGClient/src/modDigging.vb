' Checks whether the player may dig and passes the request to Send_Dig. For a start request,
' CheckTopo first returns early in any of these cases: drilling is locked, the player is dead or
' busy, a drill is already running or deep, or the mole has no HP. A completed dig on tutorial
' step 10 clears the tutorial. Every status then needs a direction from 0 to 3 and a map whose
' Moral flag 13 allows digging.
Imports ORPGClient.Core
Imports ORPGClient.Logic
Imports ORPGClient.Enums
Imports ORPGClient.Methods
Imports ORPGClient.Types

Module modDigging

    Public Enum DigStatus
        start = 1
        complete = 2
        fail = 3
    End Enum

    Public Sub CheckTopo(ByVal digStat As Byte, Optional ByVal digDir As Byte = 0)
        Try

            Select Case digStat
                Case DigStatus.start
                    If canDrill = False Then
                        Exit Sub
                    End If
                    If Not Player(MyIndex).IsAlive Then
                        CheckLogMsg("Cannot drill while you are a ghost", getColor.Red)
                        Exit Sub
                    End If

                    If IsPlayerBusy(False) Then Exit Sub

                    If Player(MyIndex).DrillMod.Active = True Or drillDepth > 0 Then
                        Exit Sub
                    End If

                    If PlayerMole.hp = 0 Then Exit Sub

                Case DigStatus.complete
                    If tutorialIndex = 10 Then
                        ClearTutorial()
                    End If
                Case DigStatus.fail
            End Select

            'if dig is out of bounds exit
            If digDir > 3 Then Exit Sub

            'Check if user can dig or not
            If Moral(Map.Moral).bool(13) = True Then
                Send_Dig(digStat, digDir)
                ' Only a start locks canDrill, so later starts return early until canDrill is set
                ' true again.
                If digStat = DigStatus.start Then
                    canDrill = False
                End If
            Else
                ' When flag 13 of the map's Moral entry is false, text 108 is logged in red and
                ' nothing is sent.
                CheckLogMsg(GetText(108, Nothing), getColor.Red)
            End If

        Catch ex As Exception
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Module
