' Stand-in for SFML.Net's window module (SFML.Window): a window over a WinForms control that shows
' nothing, paces frames to the set limit, and passes the control's mouse clicks and wheel turns on
' as SFML window events when DispatchEvents is called.
Imports SFML.System

Namespace SFML.Window

    Public Class Mouse
        Public Enum Button
            Left
            Right
            Middle
        End Enum
    End Class

    Public Class MouseButtonEventArgs
        Inherits EventArgs

        Public Button As Mouse.Button
        Public X As Integer
        Public Y As Integer
    End Class

    Public Class MouseWheelScrollEventArgs
        Inherits EventArgs

        ''' <summary>Wheel notches turned; positive is away from the user.</summary>
        Public Delta As Single
        Public X As Integer
        Public Y As Integer
    End Class

    Public Class Window
        Public Event MouseButtonPressed As EventHandler(Of MouseButtonEventArgs)
        Public Event MouseWheelScrolled As EventHandler(Of MouseWheelScrollEventArgs)

        Private ReadOnly target As Control
        Private ReadOnly pending As New Queue(Of EventArgs)
        Private frameLimit As UInteger
        Private ReadOnly frameClock As Stopwatch = Stopwatch.StartNew()

        ''' <summary>
        ''' Attaches to the WinForms control that owns the handle; its mouse input is queued until
        ''' DispatchEvents.
        ''' </summary>
        Public Sub New(handle As IntPtr)
            target = Control.FromHandle(handle)
            If target IsNot Nothing Then
                AddHandler target.MouseDown, AddressOf QueueMouseDown
                AddHandler target.MouseWheel, AddressOf QueueMouseWheel
            End If
        End Sub

        Private Sub QueueMouseDown(sender As Object, e As MouseEventArgs)
            Dim pressed As Mouse.Button
            Select Case e.Button
                Case MouseButtons.Left : pressed = Mouse.Button.Left
                Case MouseButtons.Right : pressed = Mouse.Button.Right
                Case MouseButtons.Middle : pressed = Mouse.Button.Middle
                Case Else : Return
            End Select
            SyncLock pending
                pending.Enqueue(New MouseButtonEventArgs With {.Button = pressed, .X = e.X, .Y = e.Y})
            End SyncLock
        End Sub

        Private Sub QueueMouseWheel(sender As Object, e As MouseEventArgs)
            SyncLock pending
                pending.Enqueue(New MouseWheelScrollEventArgs With {.Delta = e.Delta / SystemInformation.MouseWheelScrollDelta, .X = e.X, .Y = e.Y})
            End SyncLock
        End Sub

        ''' <summary>
        ''' Raises the queued mouse events in the order they happened.
        ''' </summary>
        Public Sub DispatchEvents()
            Do
                Dim e As EventArgs
                SyncLock pending
                    If pending.Count = 0 Then Exit Do
                    e = pending.Dequeue()
                End SyncLock
                If TypeOf e Is MouseButtonEventArgs Then
                    RaiseEvent MouseButtonPressed(Me, DirectCast(e, MouseButtonEventArgs))
                Else
                    RaiseEvent MouseWheelScrolled(Me, DirectCast(e, MouseWheelScrollEventArgs))
                End If
            Loop
        End Sub

        ''' <summary>
        ''' The control's client size, or 0 x 0 when the handle belongs to no control.
        ''' </summary>
        Public ReadOnly Property Size As Vector2u
            Get
                If target Is Nothing Then Return New Vector2u(0, 0)
                Return New Vector2u(CUInt(target.ClientSize.Width), CUInt(target.ClientSize.Height))
            End Get
        End Property

        Public Sub SetFramerateLimit(limit As UInteger)
            frameLimit = limit
        End Sub

        Public Sub SetVerticalSyncEnabled(enable As Boolean)
            ' There is no display to synchronise with.
        End Sub

        ''' <summary>
        ''' Shows nothing. With a frame limit set, it waits out the rest of the frame's time.
        ''' </summary>
        Public Sub Display()
            If frameLimit > 0 Then
                Dim left As Long = CLng(1000 / frameLimit) - frameClock.ElapsedMilliseconds
                If left > 0 Then Threading.Thread.Sleep(CInt(left))
            End If
            frameClock.Restart()
        End Sub
    End Class

End Namespace
