Imports System.Text
Imports Xunit
Imports Launcher

Public Class StatusTests
    <Fact>
    Public Sub MaintenanceIsReadFromTheStatusServer()
        Using server As New WebAnswer(1, Function(url) Encoding.ASCII.GetBytes("True"))
            ' The single answer "True" should come back as a True status, and the one recorded
            ' request must be for the status path.
            Assert.True(modTools.Load_GameStatus())
            Assert.Contains("/gamestatus/text/", server.Asked(0))
        End Using
    End Sub
End Class
