' Stand-in for SlimDX's DirectInput (namespaces SlimDX and SlimDX.DirectInput), used for game
' controllers: no controller is ever attached, so enumerating devices finds none and opening one
' fails with a DirectInputException.

Namespace SlimDX

    Public Structure Result
        Public ReadOnly Property IsFailure As Boolean
    End Structure

End Namespace

Namespace SlimDX.DirectInput

    Public Enum DeviceClass
        GameController
    End Enum

    Public Enum DeviceEnumerationFlags
        AttachedOnly
    End Enum

    <Flags>
    Public Enum CooperativeLevel
        Exclusive = 1
        Background = 2
    End Enum

    Public Enum DeviceAxisMode
        Absolute
    End Enum

    <Flags>
    Public Enum ObjectDeviceType
        Axis = 1
    End Enum

    Public Class DirectInputException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class DeviceInstance
        Public ReadOnly Property InstanceName As String
        Public ReadOnly Property ProductName As String
        Public ReadOnly Property InstanceGuid As Guid
    End Class

    Public Class DirectInput
        Public Function GetDevices(deviceClass As DeviceClass, enumerationFlags As DeviceEnumerationFlags) As IList(Of DeviceInstance)
            Return New List(Of DeviceInstance)()
        End Function

        Public Function IsDeviceAttached(device As Guid) As Boolean
            Return False
        End Function
    End Class

    Public Class Capabilities
        Public ReadOnly Property ButtonCount As Integer
        Public ReadOnly Property AxesCount As Integer
    End Class

    Public Class DeviceProperties
        Public Property AxisMode As DeviceAxisMode
    End Class

    Public Class DeviceObjectInstance
        Public ReadOnly Property ObjectType As ObjectDeviceType
    End Class

    Public Class ObjectProperties
        Public Sub SetRange(lowerBound As Integer, upperBound As Integer)
        End Sub
    End Class

    ''' <summary>
    ''' Four centred point-of-view hats (-1) and 128 released buttons.
    ''' </summary>
    Public Class JoystickState
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer
        Public ReadOnly Property Z As Integer

        Public Function GetPointOfViewControllers() As Integer()
            Return {-1, -1, -1, -1}
        End Function

        Public Function GetButtons() As Boolean()
            Return New Boolean(127) {}
        End Function
    End Class

    ''' <summary>
    ''' No device is attached, so none can be opened.
    ''' </summary>
    Public Class Joystick
        Implements IDisposable

        Public Sub New(directInput As DirectInput, subsystem As Guid)
            Throw New DirectInputException("No game controller is attached.")
        End Sub

        Public ReadOnly Property Capabilities As Capabilities
        Public ReadOnly Property Information As DeviceInstance
        Public ReadOnly Property Properties As DeviceProperties

        Public Function SetCooperativeLevel(control As Control, flags As CooperativeLevel) As Result
            Return New Result()
        End Function

        Public Function GetObjects() As IList(Of DeviceObjectInstance)
            Return New List(Of DeviceObjectInstance)()
        End Function

        Public Function GetObjectPropertiesById(objectId As ObjectDeviceType) As ObjectProperties
            Return New ObjectProperties()
        End Function

        Public Function Acquire() As Result
            Return New Result()
        End Function

        Public Function Poll() As Result
            Return New Result()
        End Function

        Public Function GetCurrentState() As JoystickState
            Return New JoystickState()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
