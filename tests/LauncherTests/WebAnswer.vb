Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

' The launcher's globals are shared by every test, so the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Stands for the launcher's web servers: a proxy on 127.0.0.1 that the launcher's WebClient reaches through WebRequest.DefaultWebProxy.</summary>
Friend NotInheritable Class WebAnswer
    Implements IDisposable

    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly SavedProxy As IWebProxy = WebRequest.DefaultWebProxy
    Public ReadOnly Asked As New List(Of String)
    Private ReadOnly Server As Task
    ''' <summary>The proxy's address, for a program started with http_proxy.</summary>
    Public ReadOnly Address As String

    ''' <summary>Answers the next count requests with reply(requested URL), or with 404 Not Found where that is Nothing.</summary>
    Public Sub New(count As Integer, reply As Func(Of String, Byte()))
        Listener.Start()
        Address = "http://" & Listener.LocalEndpoint.ToString()
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(Listener.LocalEndpoint, IPEndPoint).Port)
        Server = Task.Run(Sub()
                              For i = 1 To count
                                  Using client = Listener.AcceptTcpClient(), stream = client.GetStream()
                                      Dim reader As New StreamReader(stream, Encoding.ASCII)
                                      Dim url = reader.ReadLine().Split(" "c)(1)
                                      Do While reader.ReadLine() <> "" : Loop
                                      SyncLock Asked
                                          Asked.Add(url)
                                      End SyncLock
                                      Dim body = reply(url)
                                      Dim head = Encoding.ASCII.GetBytes(String.Format("HTTP/1.1 {2}{0}Content-Length: {1}{0}Connection: close{0}{0}", vbCrLf, If(body?.Length, 0), If(body Is Nothing, "404 Not Found", "200 OK")))
                                      stream.Write(head, 0, head.Length)
                                      If body IsNot Nothing Then stream.Write(body, 0, body.Length)
                                  End Using
                              Next
                          End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = SavedProxy
        Listener.Stop()
    End Sub
End Class
