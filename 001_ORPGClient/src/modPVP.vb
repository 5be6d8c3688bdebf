''' <summary>
''' Holds PVP ranking records (name, class, kills), their array, and an arena bonus limit constant.
''' </summary>
Module modPVP

#Region "PVP Mode"

    Public Structure PVPRankingRec
        Dim Name As String
        Dim Classes As Integer
        Dim Kills As Integer
    End Structure
    Public PVPRanking() As PVPRankingRec

    Public Sub DrawPVPRanking()

    End Sub
#End Region

Public Const MaxArenaBonus As Byte = 30
End Module
