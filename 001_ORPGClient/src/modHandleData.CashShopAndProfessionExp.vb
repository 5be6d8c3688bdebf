' Handles two incoming server packets. Each handler copies the bytes into a ByteBuffer and checks
' the leading packet id, 159 or 160, returning silently on a mismatch. The cash shop handler reads
' the categories, marks top sellers as hot and reads the hot-item and promotion data before
' opening the shop. The profession handler applies new profession values and logs each change
' against the previous level and experience. Any exception is shown in a message box.
Imports ORPGCore.Extensions

Partial Module modHandleData

#Region "Incoming Packets"

    Private Sub Packet_OpenCashShop(ByVal data() As Byte)
        Try
            Dim i As Integer, z As UShort, x As UShort
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> 159 Then Exit Sub

                x = buffer.ReadUShort(True)

                ' x is the category count, and each category is preceded by its index z.
                For i = 1 To x
                    z = buffer.ReadUShort(True)
                    CashShopData(buffer, z, False)
                Next
                'Top X item solds (ordered by have to be)
                For i = 0 To 7
                    ' For each nonzero top item, categories 1 to 25 are scanned until the first
                    ' one with Icon 0, and inside each category the slots are scanned until an
                    ' empty one. For example, if TopItems(0) is 37 and category 2 holds 37 in slot
                    ' 4, Slot(4).Hot is set and the scan moves on to category 3. Hot flags are
                    ' only ever set here, never cleared.
                    modGameEditors.CheckPacket(buffer, modUI_CashShop.TopItems(i))
                    If modUI_CashShop.TopItems(i) > 0 Then
                        For x = 1 To 25
                            If modUI_CashShop.CashShop(x).Icon = 0 Then Exit For

                            For z = 1 To 100
                                If modUI_CashShop.CashShop(x).Slot(z).Item = 0 Then Exit For
                                If modUI_CashShop.TopItems(i) = modUI_CashShop.CashShop(x).Slot(z).Item Then modUI_CashShop.CashShop(x).Slot(z).Hot = True : Exit For
                            Next
                        Next
                    End If
                Next

                For i = 0 To 23
                    modGameEditors.CheckPacket(buffer, modUI_CashShop.HotItem(i).Category)
                    modGameEditors.CheckPacket(buffer, modUI_CashShop.HotItem(i).SubCategory)
                Next

                '<PromotionData>
                ServerOption.Promotion.Type = buffer.ReadByte(True)
                ServerOption.Promotion.Item = buffer.ReadUShort(True)
                ' The byte read is the upper bound, so a value of n gives n + 1 cards, and 0 still
                ' gives one card.
                ServerOption.Promotion.GameCard = New PromotionGameCardRec(buffer.ReadByte(True)) {}
                For i = 0 To UBound(ServerOption.Promotion.GameCard)
                    ServerOption.Promotion.GameCard(i).name = buffer.ReadString(True)
                    ServerOption.Promotion.GameCard(i).price = buffer.ReadString(True)
                    ServerOption.Promotion.GameCard(i).bonus = buffer.ReadUShort(True)
                Next
                '</PromotionData>
            End Using

            ' This is reached only when the id matched and no read threw.
            OpenCashShop()
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

    Private Sub Packet_ProfessionExp(ByVal data() As Byte)
        Try
            Dim z As Byte, Level As Byte, exp As UInteger, index As SByte
            Using buffer As New ByteBuffer
                buffer.WriteBytes(data)

                If buffer.ReadLong(True) <> 160 Then Exit Sub

                index = buffer.ReadSByte(True)
                ' A negative index updates all six professions, 0 to 5. Level and Exp are saved
                ' before Packet overwrites them, so ProfessionLog receives the old values.
                If index < 0 Then
                    For z = 0 To 5
                        Level = PlayerProfession(z).Level
                        exp = PlayerProfession(z).Exp
                        PlayerProfession(z).Packet(buffer)

                        ProfessionLog(z, Level, exp)
                    Next
                Else
                    ' index is non-negative here, so CByte cannot fail.
                    z = CByte(index)
                    Level = PlayerProfession(z).Level
                    exp = PlayerProfession(z).Exp
                    PlayerProfession(z).Packet(buffer)

                    ProfessionLog(z, Level, exp)
                End If
            End Using
        Catch ex As Exception
            MsgBox(GetExceptionInfo(ex).ToString)
        End Try
    End Sub

#End Region

End Module
