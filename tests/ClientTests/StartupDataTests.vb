Imports System.IO
Imports Xunit
Imports ORPGClient

Public Class StartupDataTests
    ''' <summary>
    ''' The data folder the build puts next to the client (and next to this test): its connection
    ''' points at this machine, and its interface layout, read with the client's own JSON loader,
    ''' gives every window its 51 button slots and puts the buttons of the login, register,
    ''' character and new-character screens where the menu input finds them.
    ''' </summary>
    <Fact>
    Public Sub ShippedDataPointsHereAndPlacesTheMenuButtons()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim server As ConnectionRec = LoadJSON(Of ConnectionRec)(Path.Combine(folder, "connection.json"))
        Assert.Equal("127.0.0.1", server.IP)
        Assert.Equal(7000, server.Port)

        Dim layout As String = Path.Combine(folder, "data files", "data", "interface")
        GUIWindow = LoadJSON(Of GUIWindowRec())(Path.Combine(layout, "gui.cfg"))
        Buttons = LoadJSON(Of ButtonRec())(Path.Combine(layout, "button.cfg"))
        Assert.Equal(256, GUIWindow.Length)
        Assert.Equal(501, Buttons.Length)
        Assert.All(GUIWindow, Sub(w) Assert.Equal(51, w.button.Length))

        ' Menu state and one button each: login, register, play, create.
        For Each menuButton In {({9, BUTTON_LOGIN_LOGIN}), ({0, 89}), ({10, 42}), ({4, BUTTON_NEWCHARCONFIRM})}
            Dim menu As New clsMenuUI(CByte(menuButton(0)))
            Assert.Contains(menuButton(1), menu.GetButtonList())
            Assert.True(Buttons(menuButton(1)).Width > 0 AndAlso Buttons(menuButton(1)).Height > 0)
        Next
    End Sub
End Class
