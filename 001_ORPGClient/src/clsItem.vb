''' <summary>
''' Item records for the inventory. Enhancement keeps a count plus six upgrade values, one per
''' EnhancementUpgrade member before count. InvItemRec carries raw stat bytes. InventorySlot pairs
''' an id and value with an Enhancement, copying upgrade arrays rather than handing them out.
''' </summary>
Public Class clsItem
    Enum EnhancementUpgrade
        strength
        endurance
        spirit
        vitality
        intelligence
        agility
        count
    End Enum

    Structure Enhancement
        Dim count As Byte
        Dim upgrade As UShort()

        ''' <summary>
        ''' ReDim Preserve makes upgrade exactly six entries and keeps earlier values. A Nothing
        ''' argument leaves those values as they are; any other argument needs at least six entries.
        ''' </summary>
        Sub [Set](enhancementUpgrade As UShort())
            ReDim Preserve upgrade(5)
            If Not IsNothing(enhancementUpgrade) Then
                For i As Integer = 0 To 5
                    upgrade(i) = enhancementUpgrade(i)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Needs upgrade to be allocated, and CByte raises an overflow for any upgrade value above
        ''' 255.
        ''' </summary>
        Public Function ConvertToBytes() As Byte()
            Dim Buffer(5) As Byte

            For i As Integer = 0 To 5
                Buffer(i) = CByte(upgrade(i))
            Next

            ConvertToBytes = Buffer
        End Function
    End Structure

    Public Structure InvItemRec
        Dim num As UShort
        Dim value As UShort
        Dim slot As Byte
        Dim stat() As Byte

        ''' <summary>
        ''' Numbers above 2000 are never premium and are not looked up. Otherwise, premium means
        ''' that Item entry's Rarity is 2.
        ''' </summary>
        Function IsPremium() As Boolean
            If num > 2000 Then
                Return False
            End If

            IsPremium = (Item(num).Rarity = 2)
        End Function

        ''' <summary>
        ''' Widens the first six stat bytes to UShort to match the upgrade layout. A Nothing stat
        ''' returns Nothing.
        ''' </summary>
        Public Function StatToUpgrade() As UShort()
            If IsNothing(stat) Then
                Return Nothing
            End If

            Dim Buffer(5) As UShort

            For i As Integer = 0 To 5
                Buffer(i) = CUShort(stat(i))
            Next

            StatToUpgrade = Buffer
        End Function
    End Structure

    Public Structure InventorySlot
        Public id As UShort
        Public value As UShort
        Public enhancement As Enhancement

        Sub New(_id As UShort, _value As UShort)
            id = _id
            value = _value
        End Sub

        ''' <summary>
        ''' Arrays are reference types, so the upgrade array is copied through GetEnhancementUpgrade
        ''' and the copy owns a separate array.
        ''' </summary>
        Public Function Copy() As InventorySlot
            Return New InventorySlot With {
                .id = id,
                .value = value,
                .enhancement = New Enhancement With {
                    .count = enhancement.count,
                    .upgrade = GetEnhancementUpgrade()
                }
            }
        End Function

        ''' <summary>
        ''' The count is always stored, but upgrade values are applied only when the item's Int(13)
        ''' is positive.
        ''' </summary>
        Public Sub [Set](id As UShort, value As UShort, Optional enhancementCount As Byte = 0, Optional enhancementUpgrade As UShort() = Nothing)
            Me.id = id
            Me.value = value
            enhancement.count = enhancementCount

            If Item(id).Int(13) > 0 Then
                enhancement.[Set](enhancementUpgrade)
            End If
        End Sub

        Public Function GetEnhancementUpgrade() As UShort()
            If IsNothing(enhancement.upgrade) Then
                Return Nothing
            End If

            Dim Buffer(5) As UShort

            For i As Integer = 0 To 5
                Buffer(i) = CUShort(enhancement.upgrade(i))
            Next

            GetEnhancementUpgrade = Buffer
        End Function

        ''' <summary>
        ''' Plain ReDim allocates a new six-entry array of zeros instead of clearing the old one.
        ''' </summary>
        Public Sub Clear()
            id = 0
            value = 0
            enhancement.count = 0
            ReDim enhancement.upgrade(5)
        End Sub
    End Structure
End Class
