''' <summary>
''' Holds four integer components, A to D, with access by position 1 to 4, a count of leading
''' positive components, and copying into a new instance.
''' </summary>
Public Class QuadVector
    Sub New(a As Integer, b As Integer, c As Integer, d As Integer)
        Me.A = a
        Me.B = b
        Me.C = c
        Me.D = d
    End Sub

    Public Sub ReNew()
        Me.A = A
        Me.B = B
        Me.C = C
        Me.D = D
    End Sub

    ''' <summary>
    ''' Positions 1 to 4 map to A to D. Any other value, such as 0 or 5, falls through the Select
    ''' and returns 0, which looks the same as a zero component.
    ''' </summary>
    Public Function Index(Val As Integer) As Integer
        Index = 0
        Select Case Val
            Case 1
                Index = A
            Case 2
                Index = B
            Case 3
                Index = C
            Case 4
                Index = D
        End Select
    End Function

    ''' <summary>
    ''' Counts only the unbroken run of positive values starting at A, because each test also
    ''' requires every earlier component to be positive. For A=3, B=0, C=5, D=7 the result is 1.
    ''' </summary>
    Public Function Count() As Integer
        Count = 0
        If A > 0 Then
            Count = 1
        End If
        If A > 0 And B > 0 Then
            Count = 2
        End If
        If A > 0 And B > 0 And C > 0 Then
            Count = 3
        End If
        If A > 0 And B > 0 And C > 0 And D > 0 Then
            Count = 4
        End If
        Return Count
    End Function

    Private saveA As Integer
    Property A As Integer
        Get
            Return saveA
        End Get
        Set(ByVal value As Integer)
            saveA = value
        End Set
    End Property

    Private saveB As Integer
    Property B As Integer
        Get
            Return saveB
        End Get
        Set(ByVal value As Integer)
            saveB = value
        End Set
    End Property

    Private saveC As Integer
    Property C As Integer
        Get
            Return saveC
        End Get
        Set(ByVal value As Integer)
            saveC = value
        End Set
    End Property

    Private saveD As Integer
    Property D As Integer
        Get
            Return saveD
        End Get
        Set(ByVal value As Integer)
            saveD = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a separate instance typed as Object, so callers must cast it, and later changes to
    ''' one instance do not reach the other.
    ''' </summary>
    Public Function Clone() As Object
        Clone = New QuadVector(A, B, C, D)

        Return Clone
    End Function
End Class
