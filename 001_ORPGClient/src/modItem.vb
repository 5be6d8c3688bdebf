' Builds inventory item records and prepares item drops. CopyItem fills a clsItem.InvItemRec from
' an item id. It keeps the amount only for stackable items and the stat bytes only for items with
' an Enhancement value. SendDropItem runs a chain of client-side checks and calls Send_MapDropItem
' only when every check passes.
Imports SFML.System

Module modItem

#Region "Database"

    Public Const MAX_ITEMS = 2000

#End Region

#Region "Storage"

    Public Function CopyItem(ByVal itemId As UShort,
                             ByVal itemVal As Integer,
                             Optional ByVal itemSlot As Byte = 0,
                             Optional ByVal itemStat As Byte() = Nothing
                            ) As clsItem.InvItemRec
        Try
            ' Ids rejected by NotValid against MAX_ITEMS return Nothing before any field is set.
            If NotValid(itemId, MAX_ITEMS) Then Return Nothing

            CopyItem = Nothing

            With CopyItem
                .num = itemId

                ' CUShort throws on an amount outside 0 to 65535, such as 70000, and the handler
                ' then returns Nothing.
                .value = CUShort(IIf(Item(itemId).Stackable, itemVal, 0)) '// <-- Value is zero if the item has desactived the stack.

                .slot = itemSlot

                If Item(itemId).Int(MyItemInt.Enhancement) > 0 Then
                    ' ReDim (5) gives six entries, 0 to 5. They stay zero when itemStat is absent,
                    ' and an itemStat with fewer than six entries ends in the handler.
                    ReDim .stat(5)
                    If Not IsNothing(itemStat) Then
                        For i = 0 To 5
                            .stat(i) = itemStat(i)
                        Next i
                    End If
                End If

            End With

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region


#Region "Outgoing Packets"

    Public Sub SendDropItem(ByVal invNum As Byte, ByVal Amount As Long)

        Try
            If InBank Or InShop Or FishingActive Then Exit Sub

            If invNum <= 0 Or invNum > 49 Then
                Exit Sub
            End If

            Dim itemId = GetInvItemNum(invNum)

            If PlayerInv(invNum).id < 1 Or PlayerInv(invNum).id > MAX_ITEMS Then
                Exit Sub
            End If

            If Item(itemId).Stackable Then
                ' A stackable slot whose value is 0 may still drop with Amount 1. Otherwise Amount
                ' must lie between 0 and the stack size, so dropping 12 from a stack of 10 is
                ' refused.
                If Amount = 1 And PlayerInv(invNum).id > 0 And PlayerInv(invNum).value = 0 Then

                Else
                    If Amount < 0 Or Amount > PlayerInv(invNum).value Then
                        Exit Sub
                    End If
                End If
            End If

            If Not Player(MyIndex).IsAlive Then
                Exit Sub
            End If

            If Item(itemId).BindType = 1 Or Item(itemId).BindType = 3 Then
                Exit Sub
            End If

            Send_MapDropItem(invNum, Amount)

        Catch ex As Exception
            GetExceptionInfo(ex)
        End Try

    End Sub

#End Region

End Module
