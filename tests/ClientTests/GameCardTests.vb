Imports Xunit
Imports ORPGClient

Public Class GameCardTests
    <Fact>
    Public Sub PurchaseWithoutTheGameProcessReadsBackNotRunning()
        Dim card As New clsGameCard With {.id = 3, .name = "Gold", .price = 2.5}
        ' The card answers for itself, so the purchase needs no server; the call gets the card and
        ' a (1, "key") pair.
        Dim answer As clsAPIResponse = card.getApiResponse(card, New Tuple(Of Integer, String)(1, "key"))
        ' With no game process, the answer carries result 2 and order id 0.
        Assert.Equal(2, answer.resultado)
        Assert.Equal(0, answer.ordenid)
        Assert.EndsWith("client is not running.", answer.mensaje)
    End Sub
End Class
