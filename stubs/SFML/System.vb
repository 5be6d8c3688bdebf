' Stand-in for SFML.Net's system module (SFML / SFML.System): the base of the disposable SFML
' objects, the load failure exception and the small value types, holding only what the client uses.

Namespace SFML

    ''' <summary>
    ''' Base of the SFML objects the client disposes (textures, sprites, texts, sounds).
    ''' </summary>
    Public MustInherit Class ObjectBase
        Implements IDisposable

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Thrown when a resource (texture, font, sound) can't be loaded from what it was given.
    ''' </summary>
    Public Class LoadingFailedException
        Inherits Exception

        Public Sub New(resourceName As String, Optional inner As Exception = Nothing)
            MyBase.New("Failed to load " & resourceName, inner)
        End Sub
    End Class

End Namespace

Namespace SFML.System

    Public Structure Vector2f
        Public X As Single
        Public Y As Single

        Public Sub New(x As Single, y As Single)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Vector2i
        Public X As Integer
        Public Y As Integer
    End Structure

    Public Structure Vector2u
        Public X As UInteger
        Public Y As UInteger

        Public Sub New(x As UInteger, y As UInteger)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    ''' <summary>
    ''' A span of time, kept in microseconds.
    ''' </summary>
    Public Structure Time
        Private ReadOnly microseconds As Long

        Friend Sub New(seconds As Double)
            microseconds = CLng(seconds * 1000000.0)
        End Sub

        Public Function AsSeconds() As Single
            Return CSng(microseconds / 1000000.0)
        End Function
    End Structure

End Namespace
