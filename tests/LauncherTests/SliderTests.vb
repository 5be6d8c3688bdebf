Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Xunit
Imports Launcher

Public Class SliderTests
    <Fact>
    Public Sub SlideTakesItsLinkTitleAndImageFromTheNewsServer()
        Dim png As New MemoryStream()
        Using img As New Bitmap(8, 4)
            img.Save(png, ImageFormat.Png)
        End Using
        ' Fail is cleared first, so the final assert shows that this Download did not set it.
        modGlobals.Fail = False
        ' Four requests are answered, and the test expects slide 1 to be filled from the answers
        ' to URLs ending in /orden/2.
        Using server As New WebAnswer(4, Function(url)
                                             If url.EndsWith("/orden/2/link") Then Return Encoding.UTF8.GetBytes("http://news.example/2")
                                             If url.EndsWith("/orden/2/titulo") Then Return Encoding.UTF8.GetBytes("Second news")
                                             If url.EndsWith("/orden/2/imagen") Then Return Encoding.UTF8.GetBytes("http://img.example/2.png")
                                             ' An 8×4 PNG is the answer to every URL not matched
                                             ' above, so the slide's image download has real image
                                             ' data for the texture.
                                             Return png.ToArray()
                                         End Function)
            modUpdater.Download(1)
        End Using
        Assert.Equal("http://news.example/2", modGlobals.Slider(1).Url)
        Assert.Equal("Second news", modGlobals.Slider(1).Title)
        Assert.NotNull(modGlobals.Slider(1).Texture)
        Assert.False(modGlobals.Fail)
    End Sub

    <Fact>
    Public Sub SlideThatCannotBeFetchedShowsTheFallback()
        ' Port 0 lets the system pick a free port, and stopping the listener right away leaves the
        ' proxy pointing at a port nothing accepts on, so every download fails.
        Dim closed As New TcpListener(IPAddress.Loopback, 0)
        closed.Start()
        Dim saved = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(closed.LocalEndpoint, IPEndPoint).Port)
        closed.Stop()
        ' sliderError is given a bitmap so the failed slide has an image to fall back to.
        modGlobals.sliderError = New Bitmap(4, 4)
        modGlobals.Fail = False
        Try
            modUpdater.Download(2)
        Finally
            WebRequest.DefaultWebProxy = saved
        End Try
        Assert.Equal("https://game.example", modGlobals.Slider(2).Url)
        Assert.NotNull(modGlobals.Slider(2).Texture)
        Assert.True(modGlobals.Fail)
        ' The globals are shared across tests, so Fail is reset for the next one.
        modGlobals.Fail = False
    End Sub
End Class
