' Part of the stand-in for the game server: what it tells a player entering the game (the tutorial
' step of a new character's first entry, and the entry announcement to everyone in the game).
' It is not a game server: it answers from the request and the store.
'   tutorial.json   FirstEntry: the help topic (the client's help.cfg entry) that a character's
'                   first entry starts as the tutorial (STutorial); Joined: the number of the
'                   client's language text that announces who entered (SServerMsg), -1 for none.
' Whether a character had its first entry is kept with it in accounts.json.

Imports System.IO
Imports Newtonsoft.Json

Public Class TutorialData
    Public Property FirstEntry As Integer
    Public Property Joined As Integer = -1
End Class

Partial Public Class Character
    ' True once the character entered the game (and got the first-entry tutorial).
    Public Property Entered As Boolean
End Class

Partial Public Class GameServer

    ' The sessions that chose a character (CUseChar) and have not yet entered the game.
    Private ReadOnly Joining As New HashSet(Of Session)

    ''' <summary>At CUseChar: the character is on its way in (its map comes next).</summary>
    Private Sub TutorialJoin(s As Session)
        If s.Character IsNot Nothing AndAlso s.Index > 0 AndAlso Not s.InGame Then Joining.Add(s)
    End Sub

    ''' <summary>
    ''' At CNeedMap, once the character is in the game: on its way in, everyone in the game is told
    ''' who entered (SServerMsg), and a character's very first entry starts the tutorial (STutorial).
    ''' </summary>
    Private Sub TutorialEnter(s As Session)
        Dim c = s.Character
        If c Is Nothing OrElse Not s.InGame OrElse Not Joining.Remove(s) Then Return
        Dim data = JsonConvert.DeserializeObject(Of TutorialData)(File.ReadAllText(Path.Combine(Store.Folder, "tutorial.json")))
        If data.Joined >= 0 Then
            For Each o In Sessions.Where(Function(x) x.InGame).ToList()
                Send(o, 96, Sub(b)                    ' SServerMsg: the text's number, its value, a colour
                                b.WriteShort(CShort(data.Joined))
                                b.WriteString(c.Name)
                                b.WriteString(White)
                            End Sub)
            Next
        End If
        If c.Entered Then Return
        c.Entered = True
        Store.SaveAccounts()
        Send(s, 114, Sub(b) b.WriteUShort(CUShort(data.FirstEntry)))   ' STutorial
    End Sub

End Class
