''' <summary>
''' Mutable integer triple, X, Y and Z, each kept in its own private backing field. Unlike Vector2,
''' all three values must be given at construction.
''' </summary>
Public Class VectorXYZ
    ''' <summary>
    ''' Me. is required because VB ignores case, so the parameters share the property names and an
    ''' unqualified X means the parameter.
    ''' </summary>
    Sub New(ByVal X As Integer, ByVal Y As Integer, ByVal Z As Integer)
        Me.X = X
        Me.Y = Y
        Me.Z = Z
    End Sub


    Private saveZ As Integer
    Property Z As Integer
        Get
            Return saveZ
        End Get
        Set(ByVal value As Integer)
            saveZ = value
        End Set
    End Property

    Private saveX As Integer
    Property X As Integer
        Get
            Return saveX
        End Get
        Set(ByVal value As Integer)
            saveX = value
        End Set
    End Property

    Private saveY As Integer
    Property Y As Integer
        Get
            Return saveY
        End Get
        Set(ByVal value As Integer)
            saveY = value
        End Set
    End Property

End Class
