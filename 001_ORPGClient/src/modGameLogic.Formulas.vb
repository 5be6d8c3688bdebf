' Holds the speed formula records and three client display helpers. The paperdoll helper builds a
' comma-separated string of 16 item ids, one per equipment slot. For each slot it uses the cash
' item if one is set and the normal item otherwise. The other helpers shorten currency amounts and
' map a stat to a three-letter label.
Imports System.Runtime.CompilerServices
Imports SFML.Audio
Partial Module modGameLogic

#Region "Structs"

    Structure FormulaRec
        Dim Speed As SpeedFormulaRec
    End Structure

    ''' <summary>
    ''' Keeps separate speed values for normal, buff and mount cases; nothing in this file reads
    ''' them.
    ''' </summary>
    Structure SpeedFormulaRec
        Dim Normal As Double
        Dim Buff As Double
        Dim Mount As Double
    End Structure

#End Region

#Region "Shop Logic"

#End Region

#Region "Equipment Logic"

    ''' <summary>
    ''' With no cashEquipmentList, both ids come from the player's stored equipment; otherwise the
    ''' passed arrays are used, indexed by slot and cash slot.
    ''' </summary>
    Public Function convertPaperdollToString(ByVal playerIndex As UInt16, Optional ByVal equipmentList() As UInt16 = Nothing, Optional ByVal cashEquipmentList() As UInt16 = Nothing) As String
        Dim returnId As String = ""

        For i = 1 To 16
            Dim ending As String
            Dim cashSlot As Byte
            Dim cashId As UInt16
            Dim equipId As UInt16

            If i < 16 Then
                ending = ","
            Else
                ending = ""
            End If

            ' Maps each equipment slot to its matching cash slot; slots 5, 9, 13 and 14 fall to
            ' cash slot 0.
            Select Case i
                Case 2
                    cashSlot = 1
                Case 3
                    cashSlot = 2
                Case 7
                    cashSlot = 5
                Case 11
                    cashSlot = 8
                Case 1
                    cashSlot = 12
                Case 15
                    cashSlot = 11
                Case 6
                    cashSlot = 4
                Case 8
                    cashSlot = 6
                Case 12
                    cashSlot = 9
                Case 4
                    cashSlot = 3
                Case 10
                    cashSlot = 7
                Case 16
                    cashSlot = 10
                Case Else
                    cashSlot = 0
            End Select

            If Not IsNothing(cashEquipmentList) Then
                ' A cash id of 0 means no cash item, so the normal item id for this slot is used
                ' instead.
                If cashEquipmentList(cashSlot) > 0 Then
                    cashId = cashEquipmentList(cashSlot)
                Else
                    cashId = 0
                    equipId = equipmentList(i)
                End If
            Else
                equipId = Player(playerIndex).GetEquipmentId(CType(i, Equipment))
                cashId = GetPlayerCashEquipment(playerIndex, CType(cashSlot, CashEquipment))
            End If

            ' Each of the 16 slots always writes one id, with commas only between them; for
            ' example, cash id 500 in slot 2 makes the second field "500".
            returnId += IIf(cashId > 0, cashId, equipId).ToString() + ending
        Next

        convertPaperdollToString = returnId
    End Function

#End Region

    Public Function ConvertCurrency(ByVal Amount As Long) As String
        ' Int floors each quotient, so 15500 gives "15k" and 1500000 gives "1m"; 9999 and any
        ' negative amount are returned unchanged.
        If Int(Amount) < 10000 Then
            Return Amount.ToString()
        ElseIf Int(Amount) <= 999999 Then ' 999 999
            Return String.Format("{0}k", Int(Amount / 1000))
        ElseIf Int(Amount) <= 999999999 Then ' 999m
            Return String.Format("{0}m", Int(Amount / 1000000))
        Else
            Return String.Format("{0}b", Int(Amount / 1000000000))
        End If
    End Function

    Public Function GetStatName(ByVal Stat As Stats) As String
        Select Case Stat
            Case Stats.strength
                Return "STR"
            Case Stats.endurance
                Return "END"
            Case Stats.intelligence
                Return "INT"
            Case Stats.agility
                Return "AGI"
            Case Stats.spirit
                Return "SPR"
            Case Else
                ' Any stat not listed gets the label "NULL".
                Return "NULL"
        End Select
    End Function

End Module
