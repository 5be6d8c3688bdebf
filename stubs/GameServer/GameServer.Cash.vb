' Part of the stand-in for the game server: the cash shop, its coupons and the cash inventory. It is
' not a game server and no billing service: it sells no points for money. The points come only from
' its store, where a tester may set them; the game-card purchase stays the client's own (Steam).
'   cash.json   Shops: the cash shops by the client's CashShop number (name, icon, slots of item,
'               amount and price in points); Top: the best-selling items; Hot: the (shop, slot) pairs
'               of the "New" list; GameCards: the cards the pop-up shows (name, price text, bonus);
'               Coupons: by code, the points or the item (and amount) each gives once per account;
'               Accounts: by account name, its Points, its cash Inventory (slot 1-400: item, amount)
'               and the coupons it Used. The worn cash items are the character's CashEquipment.

Imports System.IO
Imports Newtonsoft.Json

Public Class CashData
    Public Property Shops As New Dictionary(Of Integer, CashShopInfo)
    Public Property Top As New List(Of Integer)
    Public Property Hot As New List(Of Integer())
    Public Property GameCards As New List(Of GameCardInfo)
    Public Property Coupons As New Dictionary(Of String, CouponInfo)(StringComparer.OrdinalIgnoreCase)
    Public Property Accounts As New Dictionary(Of String, CashAccount)(StringComparer.OrdinalIgnoreCase)
End Class

Public Class CashShopInfo
    Public Property Name As String = ""
    Public Property Icon As Integer = 1
    Public Property Slots As New List(Of CashSlot)
End Class

Public Class CashSlot
    Public Property Item As Integer
    Public Property Value As Integer = 1
    Public Property Price As Integer
End Class

Public Class GameCardInfo
    Public Property Name As String = ""
    Public Property Price As String = ""
    Public Property Bonus As Integer
End Class

Public Class CouponInfo
    Public Property Points As Integer
    Public Property Item As Integer
    Public Property Value As Integer = 1
End Class

Public Class CashAccount
    Public Property Points As Integer
    Public Property Inventory As New Dictionary(Of Integer, InvSlot)
    Public Property Used As New List(Of String)
End Class

Partial Public Class GameServer

    Private Const CashSlots As Integer = 400
    ' The client's CouponAlert: Completed, Wrong, Already, Full.
    Private Const CouponCompleted As Byte = 1, CouponWrong As Byte = 2, CouponAlready As Byte = 3, CouponFull As Byte = 7

    ''' <summary>Read anew each time, so that points a tester sets in the file count at once.</summary>
    Private Function LoadCash() As CashData
        Dim file = Path.Combine(Store.Folder, "cash.json")
        Dim data = If(IO.File.Exists(file), JsonConvert.DeserializeObject(Of CashData)(IO.File.ReadAllText(file)), New CashData)
        data.Coupons = New Dictionary(Of String, CouponInfo)(data.Coupons, StringComparer.OrdinalIgnoreCase)
        data.Accounts = New Dictionary(Of String, CashAccount)(data.Accounts, StringComparer.OrdinalIgnoreCase)
        Return data
    End Function

    Private Sub SaveCash(data As CashData)
        File.WriteAllText(Path.Combine(Store.Folder, "cash.json"), JsonConvert.SerializeObject(data, Formatting.Indented))
    End Sub

    Private Function CashOf(data As CashData, s As Session) As CashAccount
        Dim a As CashAccount = Nothing
        If Not data.Accounts.TryGetValue(s.Account.Name, a) Then
            a = New CashAccount
            data.Accounts(s.Account.Name) = a
        End If
        Return a
    End Function

    Private Shared Function CashSlotOf(a As CashAccount, slot As Integer) As InvSlot
        Dim inv As InvSlot = Nothing
        Return If(a.Inventory.TryGetValue(slot, inv), inv, New InvSlot)
    End Function

    Private Sub SendCoins(s As Session, a As CashAccount)
        Send(s, 8, Sub(b) b.WriteInteger(a.Points))
    End Sub

    Private Sub SendCashSlot(s As Session, a As CashAccount, slot As Integer)
        Dim inv = CashSlotOf(a, slot)
        Send(s, 129, Sub(b)
                         b.WriteUShort(slot)
                         b.WriteUShort(inv.Num)
                         b.WriteLong(inv.Value)
                     End Sub)
    End Sub

    ''' <summary>On entering the game: the account's points and cash inventory.</summary>
    Private Sub CashEnter(s As Session)
        If s.Character Is Nothing Then Return
        Dim a = CashOf(LoadCash(), s)
        SendCoins(s, a)
        For Each slot In a.Inventory.Keys
            SendCashSlot(s, a, slot)
        Next
    End Sub

    ''' <summary>Puts the item into the cash inventory (its stack, else the first free slot); 0 when full.</summary>
    Private Function PutInCash(a As CashAccount, num As Integer, value As Integer) As Integer
        Dim slot = If(FindItem(num)?.Value(Of Boolean)("Stackable"), a.Inventory.FirstOrDefault(Function(x) x.Value.Num = num).Key, 0)
        If slot = 0 Then slot = Enumerable.Range(1, CashSlots).FirstOrDefault(Function(i) CashSlotOf(a, i).Num = 0)
        If slot = 0 Then Return 0
        Dim inv = CashSlotOf(a, slot)
        a.Inventory(slot) = New InvSlot With {.Num = num, .Value = inv.Value + value}
        Return slot
    End Function

    ''' <summary>UICashShop: open sends the points and the shop (#159); close, #55 for the cash shop window.</summary>
    Private Sub OnCashShop(s As Session, m As Message)
        If InGameCharacter(s) Is Nothing Then Return
        If Not CBool(m("open")) Then
            Send(s, 55, Sub(b)
                            b.WriteUShort(UIEnum.CASHSHOP)
                            b.WriteInteger(0)
                            b.WriteString("")
                        End Sub)
            Return
        End If
        Dim data = LoadCash()
        SendCoins(s, CashOf(data, s))
        Send(s, 159, Sub(b)
                         b.WriteUShort(data.Shops.Count)
                         For Each shop In data.Shops
                             b.WriteUShort(shop.Key)
                             b.WriteString(shop.Value.Name)
                             b.WriteInteger(shop.Value.Icon)
                             b.WriteInteger(shop.Value.Slots.Count)
                             For Each t In shop.Value.Slots
                                 b.WriteUShort(t.Item)
                                 b.WriteLong(t.Value)
                                 b.WriteLong(t.Price)
                             Next
                         Next
                         For i = 0 To 7
                             b.WriteUShort(If(i < data.Top.Count, data.Top(i), 0))
                         Next
                         For i = 0 To 23
                             Dim hot = If(i < data.Hot.Count, data.Hot(i), {0, 0})
                             b.WriteByte(hot(0))
                             b.WriteByte(hot(1))
                         Next
                         b.WriteByte(0)                                     ' no promotion
                         b.WriteUShort(0)
                         Dim cards = If(data.GameCards.Count > 0, data.GameCards, New List(Of GameCardInfo) From {New GameCardInfo})
                         b.WriteByte(cards.Count - 1)                       ' the last card's index
                         For Each card In cards
                             b.WriteString(card.Name)
                             b.WriteString(card.Price)
                             b.WriteUShort(card.Bonus)
                         Next
                     End Sub)
    End Sub

    ''' <summary>CBuyItem from the cash shop: shopSlot is the cash shop, quantity the slot in it; paid in points.</summary>
    Private Sub OnCashBuy(s As Session, m As Message)
        If InGameCharacter(s) Is Nothing Then Return
        Dim data = LoadCash()
        Dim a = CashOf(data, s)
        Dim shop As CashShopInfo = Nothing
        Dim slot = CInt(m("quantity"))
        If Not data.Shops.TryGetValue(CInt(m("shopSlot")), shop) OrElse slot < 1 OrElse slot > shop.Slots.Count Then
            Tell(s, "There is nothing to buy there.")
            Return
        End If
        Dim t = shop.Slots(slot - 1)
        If a.Points < t.Price Then
            Tell(s, $"You need {t.Price} points for that; you have {a.Points}.")
            Return
        End If
        Dim got = PutInCash(a, t.Item, t.Value)
        If got = 0 Then
            Tell(s, "Your cash inventory is full.")
            Return
        End If
        a.Points -= t.Price
        SaveCash(data)
        Console.WriteLine("  {0} bought {1} x{2} for {3} points, {4} left", s.Account.Name, FindItem(t.Item)?.Value(Of String)("Name"), t.Value, t.Price, a.Points)
        SendCoins(s, a)
        SendCashSlot(s, a, got)
    End Sub

    ''' <summary>Coupon: a known code gives its points or item once per account; #140 tells the client how it went.</summary>
    Private Sub OnCoupon(s As Session, m As Message)
        If InGameCharacter(s) Is Nothing Then Return
        Dim data = LoadCash()
        Dim a = CashOf(data, s)
        Dim code = CStr(m("code")).Trim()
        Dim coupon As CouponInfo = Nothing
        Dim alert = CouponCompleted, value = 0, got = 0
        If Not data.Coupons.TryGetValue(code, coupon) Then
            alert = CouponWrong
        ElseIf a.Used.Contains(code, StringComparer.OrdinalIgnoreCase) Then
            alert = CouponAlready
        ElseIf coupon.Item > 0 Then
            got = PutInCash(a, coupon.Item, coupon.Value)
            If got = 0 Then alert = CouponFull Else value = coupon.Item
        Else
            a.Points += coupon.Points
            value = coupon.Points
        End If
        Console.WriteLine("  coupon {0} for {1}: {2}", code, s.Account.Name, {"", "taken", "unknown", "used already", "", "", "", "cash inventory full"}(alert))
        If alert = CouponCompleted Then
            a.Used.Add(code)
            SaveCash(data)
            If got > 0 Then SendCashSlot(s, a, got) Else SendCoins(s, a)
        End If
        Send(s, 140, Sub(b)
                         b.WriteByte(alert)
                         b.WriteInteger(value)
                     End Sub)
    End Sub

    ''' <summary>UseCashItem: equipment from the cash inventory is worn (what was worn there goes back to the slot).</summary>
    Private Sub OnUseCashItem(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing Then Return
        Dim data = LoadCash()
        Dim a = CashOf(data, s)
        Dim slot = CInt(m("invSlot"))
        Dim inv = CashSlotOf(a, slot)
        Dim type = Field(FindItem(inv.Num), "Type")
        Dim eq = If(type >= 1 AndAlso type <= 16, EquipSlotOfType(type), 0)
        If inv.Num = 0 OrElse eq = 0 OrElse eq > c.CashEquipment.Length Then
            Tell(s, If(inv.Num = 0, $"Cash inventory slot {slot} is empty.", $"{FindItem(inv.Num)?.Value(Of String)("Name")} can't be worn."))
            Return
        End If
        Dim worn = c.CashEquipment(eq - 1)
        c.CashEquipment(eq - 1) = inv.Num
        a.Inventory(slot) = New InvSlot With {.Num = worn, .Value = If(worn > 0, 1, 0)}
        Store.SaveAccounts()
        SaveCash(data)
        SendWornEquipment(s)
        SendCashSlot(s, a, slot)
    End Sub

    ''' <summary>CUnequip of a cash slot (1-12): the worn cash item goes to the first free cash inventory slot.</summary>
    Private Sub OnCashUnequip(s As Session, m As Message)
        Dim c = InGameCharacter(s)
        If c Is Nothing OrElse Not CBool(m("cash")) Then Return
        Dim eq = CInt(m("slot"))
        If eq < 1 OrElse eq > c.CashEquipment.Length OrElse c.CashEquipment(eq - 1) = 0 Then Return
        Dim data = LoadCash()
        Dim a = CashOf(data, s)
        Dim free = Enumerable.Range(1, CashSlots).FirstOrDefault(Function(i) CashSlotOf(a, i).Num = 0)
        If free = 0 Then
            Tell(s, "Your cash inventory is full.")
            Return
        End If
        a.Inventory(free) = New InvSlot With {.Num = c.CashEquipment(eq - 1), .Value = 1}
        c.CashEquipment(eq - 1) = 0
        Store.SaveAccounts()
        SaveCash(data)
        SendWornEquipment(s)
        SendCashSlot(s, a, free)
    End Sub

    ''' <summary>SwapSlots of the cash inventory (window 23): the two slots change places.</summary>
    Private Sub OnCashSwap(s As Session, m As Message)
        If InGameCharacter(s) Is Nothing OrElse CInt(m("type")) <> UIEnum.CASHINVENTORY Then Return
        Dim x = CInt(m("oldSlot")), z = CInt(m("newSlot"))
        If x < 1 OrElse x > CashSlots OrElse z < 1 OrElse z > CashSlots Then Return
        Dim data = LoadCash()
        Dim a = CashOf(data, s)
        Dim t = CashSlotOf(a, x)
        a.Inventory(x) = CashSlotOf(a, z)
        a.Inventory(z) = t
        SaveCash(data)
        SendCashSlot(s, a, x)
        SendCashSlot(s, a, z)
    End Sub

End Class
