''' <summary>
''' Finds attached DirectInput game controllers, connects one, and turns its polled state into named
''' button and direction queries. GetJoystickList rebuilds GUIDArray and keeps or resets the
''' selection. ConnectJoystick creates the device and its button-name map, and initJoy sets axis
''' ranges and acquires it. UpdateJoystick must then be called repeatedly to refresh the axis_x,
''' axis_y, intPoview and button values that the query methods read. IDJoystick of -1 means no
''' device is selected.
''' </summary>
Public Class clsJoystick
    Public IDJoystick As Integer = -1
    Public GUIDArray() As Guid
    ''' <summary>
    ''' Each read asks DirectInput again, so the Count, the ReDim size and the loop below each get
    ''' their own fresh device list.
    ''' </summary>
    ReadOnly Property GameControllerList() As System.Collections.Generic.List(Of SlimDX.DirectInput.DeviceInstance)
        Get
            Return dinput.GetDevices(SlimDX.DirectInput.DeviceClass.GameController, SlimDX.DirectInput.DeviceEnumerationFlags.AttachedOnly)
        End Get
    End Property
    ''' <summary>
    ''' Last changed point-of-view reading, in POV_Position units. Its starting value of -1 matches
    ''' Neutral.
    ''' </summary>
    Public intPoview As Integer = -1

    Public Sub GetJoystickList(form As Control)
        Dim PointOfView As Integer = 0
        Dim Name As String = Nothing
        Dim tmpGUID As Guid
        Try
            If GameControllerList.Count > 0 Then
                'Guardamos el GUID del Joystick que hemos seleccionado
                If PointOfView <> -1 And IDJoystick <> -1 Then
                    Try
                        ' Remembers the selected device by GUID so it can be found again after the
                        ' list is rebuilt and the indexes shift.
                        tmpGUID = GUIDArray(IDJoystick)
                    Catch exp As Exception
                        MsgBox(String.Format("GUID Error: {0}", exp.Message))
                    End Try
                End If
                'Redimensionamos el Join stick
                ReDim GUIDArray(GameControllerList.Count - 1)
                Dim cont As Integer = 0
                For Each item As SlimDX.DirectInput.DeviceInstance In GameControllerList
                    Name = String.Format("{0} {1}", cont, item.ProductName)
                    GUIDArray(cont) = item.InstanceGuid
                    cont += 1
                Next

                ' The first detection connects index 0, and so does a call after the remembered device
                ' is gone. Other calls only move IDJoystick to the remembered device's new index.
                If IDJoystick < 0 OrElse Array.IndexOf(GUIDArray, tmpGUID) < 0 Then
                    IDJoystick = 0
                    ConnectJoystick(form, 0)
                Else
                    ' Example: if the remembered controller was at index 1 and now enumerates
                    ' first, IDJoystick becomes 0 without reconnecting.
                    For i As Integer = 0 To (GUIDArray.Length - 1)
                        If GUIDArray(i) = tmpGUID Then
                            IDJoystick = i
                        End If
                    Next
                End If
                modTypes.Options.MyJoystick.ID = CByte(IDJoystick)
            Else
                Me.Name = Nothing
                IDJoystick = -1
            End If
        Catch exp As SlimDX.DirectInput.DirectInputException
            ' A DirectInput failure turns joystick input off in the options and reports it in chat
            ' before logging the details.
            modTypes.Options.MyJoystick.ID = 0
            modTypes.Options.MyJoystick.Active = False
            modUI_Chat.AddText("Joystick Issue #1", getColor.Red, Nothing, False, 0)
            GetExceptionInfo(exp, String.Format("{0}-{1}-{2}", IDJoystick, Name, IsNothing(GameControllerList)), False)
        Catch exp As Exception
            GetExceptionInfo(exp, "", False)
        End Try
    End Sub
    Dim dinput As New SlimDX.DirectInput.DirectInput
    '-1 no hay ningun joystick Connectado
    '0 hay uno conectado, 1 hay uno varios conectados
    Dim Joystick As SlimDX.DirectInput.Joystick
    'Conectamos el joystick
    Sub ConnectJoystick(form As Control, lista As Integer)
        ' Indexes past the end of GUIDArray are ignored. GetJoystickList must have filled
        ' GUIDArray before this call.
        If lista > UBound(GUIDArray) Then Exit Sub
        If lista > -1 Then 'Have Joystick Connect
            Dim JoyStickTemp As SlimDX.DirectInput.Joystick = New SlimDX.DirectInput.Joystick(dinput, GUIDArray(lista))
            ' Clearing nameButton matters on reconnect, because Dictionary.Add below throws on a
            ' name that is already present.
            If Joystick IsNot Nothing Then
                Joystick.Dispose()
                Joystick = Nothing
                nameButton.Clear()
            End If
            Joystick = JoyStickTemp
            'Comprovamos que se ha generado correctamente el nuevo Joystick
            If Joystick Is Nothing Then
                MessageBox.Show("Error no se pudo conectar el mando, el dispositivo no se pudo encontrar")
            Else
                'Iniciamos
                intButtons = Joystick.Capabilities.ButtonCount
                intAxes = Joystick.Capabilities.AxesCount

                ' More than four axes with at most ten buttons selects the first layout. There L2
                ' and R2 sit at indexes 10 and 11, which UpdateJoystick drives from the Z axis.
                If intAxes > 4 And intButtons <= 10 Then
                    needAxi_z = True
                    Dim nombreBoton As String() = {"EQUIS", "CIRCULO", "CUADRADO", "TRIANGULO", "L1", "R1", "SELECT", "START", "L", "R", "L2", "R2", "PS", "EXTRA1", "EXTRA2"}
                    For i As Integer = 0 To nombreBoton.Length - 1
                        nameButton.Add(nombreBoton(i), i)
                    Next
                Else
                    needAxi_z = False
                    Dim nombreBoton As String() = {"TRIANGULO", "CIRCULO", "EQUIS", "CUADRADO", "L1", "R1", "L2", "R2", "START", "SELECT", "L", "R", "PS", "EXTRA1", "EXTRA2"}
                    For i As Integer = 0 To nombreBoton.Length - 1
                        nameButton.Add(nombreBoton(i), i)
                    Next
                End If
                RaiseEvent online()
                Me.IDJoystick = lista
                initJoy(form, Joystick)
            End If
            modTypes.Options.MyJoystick.ID = CByte(IDJoystick)
            Call Save_Options()
        Else
            MessageBox.Show("Error seleccione un mando de la lista. De lo contrario de no haber conecte un Mando en su pc")
        End If
    End Sub
    Shared Event online()
    Shared Event Initialized()

    Private Sub initJoy(form As Control, dispo As SlimDX.DirectInput.Joystick)
        ' Exclusive plus Background claims the device exclusively and keeps it readable while the
        ' form is not focused.
        dispo.SetCooperativeLevel(form, SlimDX.DirectInput.CooperativeLevel.Exclusive Or SlimDX.DirectInput.CooperativeLevel.Background)
        'We will be using Absolute values, default is Relative Values.
        dispo.Properties.AxisMode = SlimDX.DirectInput.DeviceAxisMode.Absolute
        ' Each axis is scaled to -100..100, the scale used by axis_x, axis_y and the Z thresholds
        ' in UpdateJoystick.
        For Each deviceObject As SlimDX.DirectInput.DeviceObjectInstance In dispo.GetObjects()
            If (deviceObject.ObjectType And SlimDX.DirectInput.ObjectDeviceType.Axis) <> 0 Then
                'setting the range to (-100,100) for this axis
                dispo.GetObjectPropertiesById(deviceObject.ObjectType).SetRange(-100, 100)
            End If
        Next
        dispo.Acquire()
        CreateLogMsg($"{RTrim(dispo.Information.InstanceName)} controller is connected", getColor.Yellow)
        Name = dispo.Information.InstanceName
    End Sub
    Public Sub UpdateJoystick()
        If IDJoystick > -1 Then
            Dim attachedTest As Boolean = dinput.IsDeviceAttached(GUIDArray(IDJoystick))
            If Not attachedTest Then
                CreateLogMsg("Please connect a Controller", getColor.Red)
                IDJoystick = -1
                Exit Sub
            End If
        End If
        Try
            Joystick.Poll()
        Catch exp As SlimDX.DirectInput.DirectInputException
            Try
                ' After a failed Poll, the device is reacquired. A failed reacquire is reported,
                ' but the state read below is still attempted.
                If Joystick.Acquire.IsFailure Then
                    MsgBox("Error: " & exp.Message)
                End If
            Catch exp2 As Exception
                GetExceptionInfo(exp, "", False)
                Exit Sub
            End Try
        End Try

        Try
            Joystick_Values = Joystick.GetCurrentState
        Catch exp As SlimDX.DirectInput.DirectInputException
            modTypes.Options.MyJoystick.Active = False
            Save_Options()
            Exit Sub
        Catch exp As Exception
            GetExceptionInfo(exp, "", False)
            Exit Sub
        End Try

        axis_x = Joystick_Values.X
        axis_y = Joystick_Values.Y

        ' Only the first four POV controllers are checked. If several change in one poll, the
        ' highest changed index sets intPoview.
        Dim pov() As Integer = Joystick_Values.GetPointOfViewControllers()
        For i As Integer = 0 To 3
            If pov(i) <> POV_OLD(i) Then
                intPoview = pov(i)
                POV_OLD(i) = pov(i)
            End If
        Next

        Dim buttons() As Boolean = Joystick_Values.GetButtons()
        For i As Integer = 0 To 14
            ' Button_OLD stores True as -1 and False as 0, and the Boolean converts the same way
            ' for this comparison, so only changed buttons are written.
            If (buttons(i) <> False) <> Button_OLD(i) Then
                setButtonState(i, buttons(i))
            End If
            Button_OLD(i) = (buttons(i) <> False)
        Next

        If needAxi_z Then
            ' Median of {70, Z, 99} equals Z only when 70 <= Z <= 99. Z=85 gives 85 (pressed),
            ' while Z=40 gives 70 (not pressed). The second test covers -99..-70 in the same way.
            Dim toUP As Boolean = (Joystick_Values.Z = Median(New Integer() {70, Joystick_Values.Z, 99}))
            Dim toDOW As Boolean = (Joystick_Values.Z = Median(New Integer() {-70, Joystick_Values.Z, -99}))
            setButtonState(10, toUP)
            setButtonState(11, toDOW)
        End If

    End Sub

    Public ReadOnly Property NumberOfAxes() As Integer
        Get
            Return intAxes
        End Get
    End Property

    Public ReadOnly Property NumberOfButtons() As Integer
        Get
            Return intButtons
        End Get
    End Property

    ''' <summary>
    ''' Shared, so every instance reads the same last state, capability counts and previous button
    ''' and POV values.
    ''' </summary>
    Private Shared Joystick_Values As New SlimDX.DirectInput.JoystickState()
    'this is the declaration and initialization of object use to get the JoystickState
    'the structure holds the information about the control on the joystick

    Private Shared intAxes As Integer = 0
    Private Shared intButtons As Integer = 0
    Private Shared Button_OLD(15) As Integer
    Private Shared POV_OLD() As Integer = {-1, -1, -1, -1, -1}
    Private Shared Axis_OLD(3) As Integer

    Enum POV_Position
        Neutral = -1
        Top = 0
        TopLeft = 31500
        Left = 27000
        BottomLeft = 22500
        Bottom = 18000
        BottomRight = 13500
        Right = 9000
        TopRight = 4500
    End Enum
    Public axis_x As Integer
    Public axis_y As Integer
    Private button(15) As Boolean, arrow(4) As Boolean
    Private needAxi_z As Boolean
    Private nameButton As New Dictionary(Of String, Integer)
    Private Sub setButtonState(ByVal indice As Integer, ByVal down As Boolean)
        button(indice) = down
    End Sub
    ''' <summary>
    ''' Names are matched case-insensitively by upper-casing. An unknown name, or a call before
    ''' nameButton is filled, makes Dictionary.Item throw KeyNotFoundException.
    ''' </summary>
    Public Function buttonIsPresed(ByVal indice As String) As Boolean
        indice = indice.ToUpper
        buttonIsPresed = button(nameButton.Item(indice))

    End Function
    ''' <summary>
    ''' Matches exactly: with intPoview at 4500, only TopRight counts as pressed, not Top or Right.
    ''' </summary>
    Public Function ArrowIsPresed(ByVal reference As POV_Position) As Boolean
        ArrowIsPresed = (CInt(reference) = intPoview)
    End Function
    Public Name As String

    ''' <summary>
    ''' Sorts the passed array in place, then takes the middle element. For an even length, it takes
    ''' the mean of the two middle elements, which CInt rounds to even, so {1,2,3,4} gives 2.5 and
    ''' returns 2.
    ''' </summary>
    Public Shared Function Median(data() As Integer) As Integer
        Array.Sort(data)
        If data.Length Mod 2 = 0 Then
            Return CInt((data(data.Length \ 2 - 1) + data(data.Length \ 2)) / 2)
        Else
            Return data(data.Length \ 2)
        End If
    End Function
End Class
