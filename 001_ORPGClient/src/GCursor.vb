''' <summary>
''' Holds one cursor position as a pair of Integer coordinates plus a separate pair of Short screen
''' coordinates, all set by the constructor and then readable and writable through plain properties
''' with no checks.
''' </summary>
Public Class GCursor
    ''' <summary>
    ''' The arguments are stored as given, with no range checks and no link between the world pair
    ''' and the screen pair.
    ''' </summary>
    Public Sub New(ByVal cX As Integer, ByVal cY As Integer, ByVal cScreenX As Short, ByVal cScreenY As Short)
        _x = cX
        _y = cY
        _screenX = cScreenX
        _screenY = cScreenY
    End Sub

    Private _x As Integer
    Public Property x() As Integer
        Get
            Return _x
        End Get
        Set(ByVal value As Integer)
            _x = value
        End Set
    End Property

    Private _y As Integer
    Public Property y() As Integer
        Get
            Return _y
        End Get

        Set(ByVal value As Integer)
            _y = value
        End Set
    End Property

    Private _screenX As Short
    Public Property screenX() As Short
        Get
            Return _screenX
        End Get

        Set(ByVal value As Short)
            _screenX = value
        End Set
    End Property

    Private _screenY As Short
    Public Property screenY() As Short
        Get
            Return _screenY
        End Get

        Set(ByVal value As Short)
            _screenY = value
        End Set
    End Property
End Class
