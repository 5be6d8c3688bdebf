''' <summary>
''' Drives the numeric quantity prompt. Open records which menu asked for an amount and which item
''' slot it concerns, then shows the currency window. Write appends each typed digit to textCurrency
''' and clamps the result to a limit chosen by that menu. Close resets the shared prompt state and
''' hides the window if it is showing. All three work through module-level globals (CurrencyMenu,
''' tmpCurrencyItem, tmpCurrencyCash, textCurrency), so Open must run before Write for the limits to
''' refer to the right slot.
''' </summary>
Public Class clsUI_Currency

    Public Function Open(ByVal curType As Byte, Optional ByVal curValue As UShort = 0, Optional ByVal curValueType As Boolean = False) As Boolean
        ' CurrencyMenu selects the clamping rule in Write; menu 9 caps at GetStatPoints and never
        ' reads tmpCurrencyItem, so the slot argument is not stored for it.
        CurrencyMenu = curType
        Select Case curType
            Case 9
            Case Else
                tmpCurrencyItem = curValue
        End Select
        ' When True, menus 1, 2, 3 and 7 read their limit from PlayerCashInv instead of PlayerInv.
        tmpCurrencyCash = curValueType
        sDialogue = vbNullString
        GUIAction(UIEnum.CURRENCY, False, False)
    End Function

    Public Sub Close()
        CurrencyMenu = 0
        tmpCurrencyItem = 0
        tmpCurrencyCash = False
        ' "0" is the value Write treats as empty and replaces with the first typed digit.
        textCurrency = "0"
        tmpCurrencyEnhancement = 0

        ' GUIAction is only called to hide a visible window, so closing an already closed prompt
        ' just resets the fields.
        If GUIWindow(UIEnum.CURRENCY).Visible = True Then GUIAction(UIEnum.CURRENCY, True, False)
    End Sub

    Public Sub Write(ByVal nChar As Char)
        Try
            ' Any non-digit character is ignored here, before the concatenation below.
            If Not IsNumeric(nChar) Then Exit Sub

            ' Concatenation plus implicit conversion: "12" and '5' give 125; a result beyond
            ' UInteger's range throws into the Catch and leaves textCurrency unchanged.
            Dim tmpValue As UInteger = String.Format("{0}{1}", textCurrency, nChar)
            If nChar = ChrW(Keys.Back) Then Exit Sub

            ' Entries of seven or more characters take no further digits, except in menus 8 and
            ' 11, which rely on their own caps.
            If Len(textCurrency) >= 7 And Not CurrencyMenu = 8 And Not CurrencyMenu = 11 Then Exit Sub

            Dim maxValue As UInteger
            ' Menus without a Case here, such as 0 or 12, leave textCurrency unchanged.
            Select Case CurrencyMenu
                Case 1, 2, 3, 7
                    ' Menus 1, 2, 3 and 7 cap at the stack size in the chosen inventory slot; with
                    ' 100 held, "12" plus '5' becomes "100".
                    If tmpCurrencyCash Then
                        maxValue = PlayerCashInv(tmpCurrencyItem).value
                    Else
                        maxValue = PlayerInv(tmpCurrencyItem).value
                    End If

                    If tmpValue > maxValue Then
                        textCurrency = maxValue.ToString
                    Else
                        ' A lone "0" is replaced by the digit rather than keeping a leading zero.
                        textCurrency = CStr(IIf(textCurrency = "0", nChar, tmpValue)).ToString
                    End If
                Case 4
                    ' Menu 4 caps at the amount held in the bank slot.
                    maxValue = PlayerBank.Item(tmpCurrencyItem).value

                    If tmpValue > maxValue Then
                        textCurrency = maxValue.ToString
                    Else
                        textCurrency = CStr(IIf(textCurrency = "0", nChar, tmpValue)).ToString
                    End If
                Case 5
                    ' Menu 5 has a fixed cap of 2000; the first digit simply replaces the initial
                    ' "0".
                    If textCurrency = "0" Then
                        textCurrency = nChar.ToString
                        Exit Sub
                    End If

                    If tmpValue > 2000 Then
                        textCurrency = 2000.ToString
                    Else
                        textCurrency = tmpValue.ToString
                    End If
                Case 6, 8
                    ' Menu 6 caps at the smaller of the slot's PlayerCalaveras amount and 5000;
                    ' menu 8 uses that amount alone.
                    If CurrencyMenu = 6 Then
                        If 5000 > PlayerCalaveras(tmpCurrencyItem) Then
                            maxValue = PlayerCalaveras(tmpCurrencyItem)
                        Else
                            maxValue = 5000
                        End If
                    Else
                        maxValue = PlayerCalaveras(tmpCurrencyItem)
                    End If

                    If tmpValue > maxValue Then
                        textCurrency = maxValue.ToString
                    Else
                        textCurrency = CStr(IIf(textCurrency = "0", nChar, tmpValue)).ToString
                    End If
                Case 9
                    maxValue = Player(MyIndex).GetStatPoints

                    If tmpValue > maxValue Then
                        textCurrency = maxValue.ToString
                    Else
                        textCurrency = CStr(IIf(textCurrency = "0", nChar, tmpValue)).ToString
                    End If
                Case 10
                    maxValue = PlayerInv(tmpCurrencyItem).value

                    ' Menu 10 caps at the smaller of the inventory stack and
                    ' GetMaxPlayerStoreStack(); with a stack of 50 and a store max of 30, a typed
                    ' 45 gives "30". A typed value equal to the store max takes the Else branch
                    ' and is also limited.
                    If GetMaxPlayerStoreStack() > tmpValue Then
                        If maxValue < tmpValue Then
                            textCurrency = maxValue.ToString
                        Else
                            textCurrency = CStr(IIf(textCurrency = "0", nChar, tmpValue)).ToString
                        End If
                    Else
                        If maxValue < GetMaxPlayerStoreStack() Then
                            textCurrency = maxValue.ToString
                        Else
                            textCurrency = GetMaxPlayerStoreStack.ToString
                        End If
                    End If
                Case 11
                    ' Menu 11 has a fixed cap of 1,000,000; the numeric round trip through
                    ' tmpValue drops any leading zero.
                    If tmpValue > 1000000 Then
                        textCurrency = 1000000.ToString
                    Else
                        textCurrency = tmpValue.ToString
                    End If
                Case 13
                    ' Menu 13 caps at the quantity listed in the player store slot.
                    maxValue = PlayerStore.List(tmpCurrencyItem).item.value
                    If maxValue > tmpValue Then
                        textCurrency = tmpValue.ToString
                    Else
                        textCurrency = maxValue.ToString
                    End If
                Case 14
                    ' Menu 14 caps at the craft count for the slot, which is itself limited to
                    ' 2000.
                    Dim upgradeValue As Integer = PlayerCraft(tmpCurrencyItem).count
                    If upgradeValue > 2000 Then upgradeValue = 2000
                    If tmpValue > upgradeValue Then
                        textCurrency = upgradeValue.ToString
                    Else
                        textCurrency = tmpValue.ToString
                    End If
            End Select

        Catch ex As Exception
            ' Errors, including conversion overflow, go to GetExceptionInfo and the keystroke is
            ' dropped.
            GetExceptionInfo(ex, "", False)
        End Try
    End Sub

End Class
