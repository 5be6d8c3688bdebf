''' <summary>
''' Mutable integer x/y pair. Both constructor arguments default to 0, so New Vector2() is the
''' origin.
''' </summary>
Public Class Vector2
    Sub New(Optional ByVal X As Integer = 0, Optional ByVal Y As Integer = 0)
        Me.x = X
        Me.y = Y
    End Sub

    ''' <summary>
    ''' Result is typed as Object, so callers cast it back to Vector2 before reading x or y.
    ''' </summary>
    Public Function Copy() As Object
        Return New Vector2(x, y)
    End Function

    Private saveX As Integer
    Public Property x As Integer
        Get
            Return saveX
        End Get
        Set(ByVal value As Integer)
            saveX = value
        End Set
    End Property

    Private saveY As Integer
    Public Property y As Integer
        Get
            Return saveY
        End Get
        Set(ByVal value As Integer)
            saveY = value
        End Set
    End Property
End Class
