''' <summary>
''' Holds shop card data and purchase results. getGameCards fetches the shop item list with a plain
''' GET and passes the raw text to LoadGameCards. getApiResponse renames the running process, then
''' asks the store library for a transaction. That transaction is built from the tuple, the current
''' Steam user ID, AccountName, the card's id and name, a quantity of 1 and the price multiplied by
''' 100. The returned string is parsed into a clsAPIResponse by GetPurchaseStatus, and
''' clsAPIResponse only stores the three values given to its constructor.
''' </summary>
Public Class clsAPIResponse
    Public resultado As Integer
    Public ordenid As Integer
    Public mensaje As String

    Public Sub New(ByVal nResultado As Integer, ByVal nOrdenID As Integer, ByVal nMensaje As String)

        resultado = nResultado
        ordenid = nOrdenID
        mensaje = nMensaje

    End Sub

End Class

''' <summary>
''' Clase que guarda la información del estado de la tarjeta de juego
''' </summary>
Public Class clsGameCard

    Public id As Integer
    Public minRating As Integer
    Public rating As Integer
    Public currency As Integer
    Public estado As Integer

    Public name As String
    Public description As String
    Public image As String
    Public category As String

    Public price As Double

    Public Sub New()

    End Sub

    Public Sub New(ByVal nID As Integer, ByVal nMinRating As Integer, ByVal nRating As Integer, ByVal nCurrency As Integer, ByVal nEstado As Integer, ByVal nName As String,
                   ByVal nDescription As String, ByVal nImage As String, ByVal nCategory As String, ByVal nPrice As Double)

        id = nID
        minRating = nMinRating
        rating = nRating
        currency = nCurrency
        estado = nEstado

        name = nName
        description = nDescription
        image = nImage
        category = nCategory

        price = nPrice

    End Sub

    ''' <summary>
    ''' With no declared return type the result is typed Object, whatever LoadGameCards builds from
    ''' the text.
    ''' </summary>
    Public Function getGameCards()

        ''Retrieve the game cards from the shop API and returns the game cards
        Dim getFromAPI = ReadPlainGetAPI("https://shop.example/main/office/api/shopitem/list")

        Return LoadGameCards(getFromAPI)

    End Function

    ''' <summary>
    ''' The tuple goes out in reverse order, Item2 (the string) first and then Item1 (the integer);
    ''' the card supplies only its id, name and price.
    ''' </summary>
    Public Function getApiResponse(gc As clsGameCard, Value As Tuple(Of Integer, String))

        dso_client_lib.Compras.TiendaSteam.CambiarNombreDeProceso("DarkStory")

        Dim response As String = dso_client_lib.Compras.TiendaSteam.GenerarTransaccion(Value.Item2, Value.Item1, CStr(Steamworks.SteamUser.GetSteamID().m_SteamID), AccountName, gc.id, gc.name, 1, gc.price * 100)

        Dim api As clsAPIResponse = GetPurchaseStatus(response)
        Return api

    End Function

End Class
