' Part of the stand-in for the game server: its store, a folder of JSON files.
'   classes.json        the classes offered at character creation (message 3)
'   gamedata.json       the accepted client revision, where new characters start, and the game data (message 58)
'   maps/map{n}.json    the maps, in the fields and order of the client's MapRec
'   accounts.json       accounts and their three character slots, written by the server itself

Imports System.IO
Imports Newtonsoft.Json

Public Class Account
    Public Property Name As String
    Public Property Password As String
    Public Property Email As String
    Public Property Language As Integer
    Public Property Region As String
    ' Character slots 1 to 3 (Nothing = empty).
    Public Property Characters As Character() = New Character(2) {}
End Class

Public Class Character
    Public Property Name As String
    Public Property ClassNum As Integer
    Public Property Sex As Integer
    Public Property Sprite As Integer
    Public Property Hair As Integer
    Public Property HairTint As String = ""
    Public Property Level As Integer = 1
    Public Property Exp As Long
    Public Property StatPoints As Integer
    ' strength, endurance, spirit, vitality, intelligence, agility
    Public Property Stats As Integer() = New Integer(5) {}
    ' HP, MP, SP
    Public Property MaxVitals As Long() = New Long(2) {}
    Public Property Vitals As Long() = New Long(2) {}
    Public Property Map As Integer
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Dir As Integer
    Public Property Access As Integer
    Public Property Equipment As Integer() = New Integer(15) {}
    Public Property CashEquipment As Integer() = New Integer(11) {}
    Public Property HonorDate As String = ""
    ' The key codes of the 64 key bindings (the client's HotbarKeys order), once the player saved
    ' their own (CHotkeys); Nothing = the store's defaults.
    Public Property Hotkeys As Integer()
End Class

Public Class ClassInfo
    Public Property Name As String
    Public Property Stat As Integer() = New Integer(5) {}
    Public Property Vital As Long() = New Long(2) {}
    Public Property Sprite As New List(Of ClassSprite)
    Public Property Hair As New List(Of ClassSprite)
    Public Property HairTint As New List(Of ClassTint)
End Class

Public Class ClassSprite
    Public Property Name As String = ""
    Public Property Male As Integer
    Public Property Female As Integer
    Public Property MFace As Integer
    Public Property FFace As Integer
    Public Property Premium As Boolean
End Class

Public Class ClassTint
    Public Property Name As String = ""
    Public Property Color As String = ""
    Public Property Premium As Boolean
End Class

Public Class StartPoint
    Public Property Map As Integer = 1
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Dir As Integer
End Class

Public Class GameData
    ' The byte the client sends in CClientRevision; any other value is refused.
    Public Property ClientRevision As Integer
    Public Property Start As New StartPoint
    ' Game-menu skin (1-4) sent with SJoinGame.
    Public Property GameMenu As Integer = 1
    ' Experience to the next level = level x ExpPerLevel.
    Public Property ExpPerLevel As Long = 100
    Public Property Demo As Boolean
    Public Property Pins As New List(Of PinInfo)
    Public Property Professions As New List(Of ProfessionInfo)
    Public Property Newspaper As New NewspaperInfo
    Public Property EventItem As Integer
    Public Property WorldBoss As Date() = New Date(1) {}
    ' By MyServerMod name; a missing one has value 1 and no timer.
    Public Property ServerMods As New Dictionary(Of String, ServerModInfo)
    Public Property GlobalVar As Integer
    Public Property DailyCheck As Date
    Public Property Speed As New SpeedInfo
    Public Property SelectMode As Integer
    Public Property Selected As Integer
    ' The key bindings a character starts with: key codes in the client's HotbarKeys order (Up,
    ' Down, Left, Right, Action, ...); those not listed are unbound.
    Public Property Hotkeys As Integer() = {}
End Class

Public Class PinInfo
    Public Property Item As Integer
    Public Property Desc As String = ""
End Class

Public Class ProfessionInfo
    Public Property Icon As Integer
    ' Up to 10 upgrades of 3 ranks each.
    Public Property Upgrades As New List(Of ProfessionUpgradeInfo)
End Class

Public Class ProfessionUpgradeInfo
    Public Property Name As String() = {"", "", ""}
    Public Property Desc As String() = {"", "", ""}
    Public Property Bonus As String() = {"", "", ""}
    Public Property MaxLevel As Integer
    Public Property Icon As Integer
End Class

Public Class NewspaperInfo
    Public Property Message As String = ""
    Public Property Url As String = ""
    Public Property Cover As String = ""
    Public Property EventUrl As String = ""
    Public Property Title As String = ""
    Public Property PollName As String = ""
    Public Property Poll As String() = {"", "", "", ""}
End Class

Public Class ServerModInfo
    Public Property Value As Double = 1
    Public Property Minutes As Integer
End Class

Public Class SpeedInfo
    Public Property Normal As Double = 1
    Public Property Buff As Double = 1
    Public Property Mount As Double = 1
End Class

Public Class MapInfo
    Public Property Name As String = ""
    Public Property ESName As String = ""
    Public Property Revision As Integer
    Public Property Moral As Integer = 1
    Public Property MaxX As Byte
    Public Property MaxY As Byte
    Public Property Region As Integer
    Public Property Image As Integer
    Public Property Up As Integer
    Public Property Down As Integer
    Public Property Left As Integer
    Public Property Right As Integer
    Public Property BootMap As Integer
    Public Property BootX As Integer
    Public Property BootY As Integer
    Public Property Fog As Integer
    Public Property FogOpacity As Byte
    Public Property FogSpeed As Integer
    Public Property TileA As Integer
    Public Property TileB As Integer
    Public Property DayNight As Integer
    Public Property Parallax As Integer
    Public Property ParallaxType As Byte
    Public Property Ambience As String = ""
    Public Property NightAlpha As Integer
    Public Property InstanceMax As Integer
    Public Property MapCondition As Integer
    ' Drill area: left, top, right, bottom.
    Public Property Drill As Integer() = New Integer(3) {}
    Public Property TileOffset As Integer() = New Integer(1) {}
    ' Tile(x)(y) for x = 0..MaxX, y = 0..MaxY; a missing tile is walkable.
    Public Property Tile As TileInfo()()
    ' Npc slots 1 to 50.
    Public Property Npc As Integer() = New Integer(49) {}
    Public Property BackgroundColor As String = "0"
    Public Property PlayerStore As Boolean

    Public Function TileAt(x As Integer, y As Integer) As TileInfo
        If Tile IsNot Nothing AndAlso x < Tile.Length AndAlso Tile(x) IsNot Nothing AndAlso y < Tile(x).Length AndAlso Tile(x)(y) IsNot Nothing Then Return Tile(x)(y)
        Return New TileInfo
    End Function
End Class

Public Class TileInfo
    Public Property Type As Integer
    Public Property DirBlock As Integer
    Public Property Topo As Integer
    Public Property Data1 As Integer
    Public Property Data2 As Integer
    Public Property Data3 As Integer
    Public Property Data4 As String = ""
    Public Property DataTopo1 As Integer
End Class

Public Class Store
    Public ReadOnly Folder As String
    Public ReadOnly Accounts As List(Of Account)

    Public Sub New(folder As String)
        Me.Folder = Path.GetFullPath(folder)
        Dim file = Path.Combine(Me.Folder, "accounts.json")
        Accounts = If(IO.File.Exists(file), Read(Of List(Of Account))("accounts.json"), New List(Of Account))
    End Sub

    Private Function Read(Of T)(name As String) As T
        Return JsonConvert.DeserializeObject(Of T)(File.ReadAllText(Path.Combine(Folder, name)))
    End Function

    Public Sub SaveAccounts()
        File.WriteAllText(Path.Combine(Folder, "accounts.json"), JsonConvert.SerializeObject(Accounts, Formatting.Indented))
    End Sub

    Public Function LoadClasses() As List(Of ClassInfo)
        Return Read(Of List(Of ClassInfo))("classes.json")
    End Function

    Public Function LoadGameData() As GameData
        Return Read(Of GameData)("gamedata.json")
    End Function

    ''' <summary>Nothing when the store has no such map.</summary>
    Public Function LoadMap(number As Integer) As MapInfo
        Dim name = Path.Combine("maps", $"map{number}.json")
        If Not File.Exists(Path.Combine(Folder, name)) Then Return Nothing
        Return Read(Of MapInfo)(name)
    End Function

    ''' <summary>By account name or e-mail, either case.</summary>
    Public Function FindAccount(id As String) As Account
        Return Accounts.FirstOrDefault(Function(a) Same(a.Name, id) OrElse Same(a.Email, id))
    End Function

    Public Function FindByEmail(email As String) As Account
        Return Accounts.FirstOrDefault(Function(a) Same(a.Email, email))
    End Function

    Public Function FindCharacter(name As String) As Character
        Return Accounts.SelectMany(Function(a) a.Characters).FirstOrDefault(Function(c) c IsNot Nothing AndAlso Same(c.Name, name))
    End Function

    Private Shared Function Same(a As String, b As String) As Boolean
        Return Not String.IsNullOrEmpty(a) AndAlso String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
