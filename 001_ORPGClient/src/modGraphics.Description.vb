' Draws hover descriptions for every open window in one pass, inside a zoomed SFML view.
' DrawDescription scales the view with GetScreenView and SetGameView, calls each visible window's
' description routine and draws the pin tooltip itself, then restores the unscaled view. Because
' draws run in call order, later descriptions paint over earlier ones.
Option Strict Off
Option Explicit On

Imports SFML.Graphics
Imports SFML.Window
Imports ORPGCore

Partial Module modGraphics

    Public Sub DrawDescription()
        ' The view spans ScreenWidth/zoom by ScreenHeight/zoom, so a zoom of 2 magnifies every
        ' description drawn below by two; the cash shop window's setting decides the zoom for all
        ' of them.
        SetGameView(True, GetScreenView(modEnumerations.UIEnum.CASHSHOP))

        ' Render Cash Shop Itens
        If SelectedCashItem > 0 And modUI_CashShop.CashShopPopUpType = 0 Then
            If Not WaitingCoupon Then
                If GUIWindow(modEnumerations.UIEnum.CASHSHOP).Visible = True Then
                    ' The tooltip sits 16 pixels past the cursor, divided by ScreenZoom to convert
                    ' into view coordinates; with GlobalX 300 and ScreenZoom 2 it lands at 158.
                    DrawItemDescription(CUShort(SelectedCashItem), (GlobalX + 16) / ScreenZoom, (GlobalY + 16) / ScreenZoom)
                End If
            End If
        End If


        If GUIWindow(modEnumerations.UIEnum.Inventory).Visible = True Then modUI_Inventory.DrawInventoryItemDesc()
        'Cash Inventory
        If GUIWindow(modEnumerations.UIEnum.CASHINVENTORY).Visible = True Then DrawCashItemDesc(New Vector2(getScreenPositionX(39, , ) - 27, getScreenPositionY(39, , ) + 157))
        If GUIWindow(modEnumerations.UIEnum.BESTIARY).Visible = True Then modUI_Card.DrawInventoryCardDesc()
        If GUIWindow(modEnumerations.UIEnum.CRAFT).Visible = True Then modUI_Crafting.DrawCraftingItemDesc()
        If GUIWindow(modEnumerations.UIEnum.Character).Visible = True Then modUI_Character.DrawCharacterItemDesc()
        If InBank = True Then modUI_Bank.DrawBankItemDesc()
        If InTrade = True Then modUI_Trade.DrawTradeItemDesc()
        If GUIWindow(modEnumerations.UIEnum.Spells).Visible = True Then modUI_Spell.DrawPlayerSpellDesc()
        If modTypes.GUIWindow(modEnumerations.UIEnum.PlayerInfo).Visible Then modUI_PlayerInfo.DrawPlayerInfoItemDesc()
        ' This always runs, passing whether the current click target is the newspaper.
        DrawDailyCheckItemDesc(modTemp.ClickOnGUI = UIEnum.NEWSPAPER)

        If GUIWindow(modEnumerations.UIEnum.MEGAPHONE).Visible Then
            DrawMegaphoneItemDesc()
        End If

        If modTypes.GUIWindow(modEnumerations.UIEnum.PINS).Visible Then
            Dim slot As Integer = modUI.UI_Pins.CheckSlot(modGlobals.GlobalX, modGlobals.GlobalY)

            ' CheckSlot gives 0 when no pin is under the cursor, otherwise a 1-based slot, hence
            ' slot - 1 when indexing Pins.
            If slot > 0 Then
                ' The Single quotient is rounded into an Integer, so (301 + 16) / 2 = 158.5
                ' becomes 158 under VB's round-half-to-even.
                Dim x As Integer = (modGlobals.GlobalX + 16) / modGlobals.ScreenZoom
                Dim y As Integer = (modGlobals.GlobalY + 16) / modGlobals.ScreenZoom

                ' Panel, title, icon and description below are all positioned as offsets from this
                ' panel's top-left corner.
                modGraphics.RenderTexture(modTexture.Tex_UI(146).graphic.texture, x, y, 0, 194, 195, 97, 195, 97, modColor.dfColor, modGlobals.GameWindow)
                modGraphics.DrawFonte(modLanguage.GetText(289, {modLanguage.GetItemName(modGlobals.Pins(slot - 1).Item, 0)}), modColor.dfColor, x + 8, y + 3, 0, modGlobals.GameWindow)
                modGraphics.DrawItemIcon(modGlobals.Pins(slot - 1).Item, New Vector2(x + 7, y + 26), modColor.dfColor)
                modUI_Inventory.DrawDesc(modLanguage.GetTranslatedText(modGlobals.Pins(slot - 1).Desc), New Vector2(x, y + 96))
                modGraphics.DrawFonte("Pin", modColor.dfColor, x + 76, y + 24, 0, modGlobals.GameWindow)
                modGraphics.DrawFonte("???", modColor.dfColor, x + 76, y + 37, 0, modGlobals.GameWindow)
            End If
        End If

        If modTypes.GUIWindow(modEnumerations.UIEnum.SHOP).Visible Then
            modUI_Shop.DrawShopItemDesc()
            modUI_MasterSkill.DrawMasterSkillItem()
        End If

        ' Restores a one-to-one view so later drawing uses screen pixels again; the zoom argument
        ' is ignored when Toggle is False.
        SetGameView(False, GetScreenView(modEnumerations.UIEnum.CASHSHOP))
    End Sub

    Public Function GetScreenView(interfaceId As modEnumerations.UIEnum) As Single
        ' Returns 1 when the chosen resolution is greater than the window's zoomResolution,
        ' otherwise 2, so resolutions at or below that value double the drawing size.
        Return If(modTypes.Options.Resolution > modTypes.GUIWindow(interfaceId).zoomResolution, 1, 2)
    End Function

    Public Sub SetGameView(Toggle As Boolean, zoomSize As Single)
        Select Case Toggle
            Case False
                GameWindow.SetView(New SFML.Graphics.View(New SFML.Graphics.FloatRect(0, 0, CInt(modGlobals.ScreenWidth), CInt(modGlobals.ScreenHeight))))
            Case True
                GameWindow.SetView(New SFML.Graphics.View(New SFML.Graphics.FloatRect(0, 0, modGlobals.ScreenWidth / zoomSize, modGlobals.ScreenHeight / zoomSize)))
        End Select
    End Sub


End Module
