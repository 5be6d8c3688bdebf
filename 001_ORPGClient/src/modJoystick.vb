''' <summary>
''' Holds the joystick object whose events the client handles, and declares the winmm call that
''' reports a joystick's capabilities together with the record it fills.
''' </summary>
Module modJoystick

    ''' <summary>
    ''' WithEvents lets other code attach handlers to JOYSTICK through Handles clauses.
    ''' </summary>
    Public WithEvents JOYSTICK As New clsJoystick

    ''' <summary>
    ''' Calls the ANSI entry point; uSize should be the byte size of JOYCAPS so the native call
    ''' knows how much of the record to fill.
    ''' </summary>
    Private Declare Function joyGetDevCaps Lib "winmm.dll" Alias "joyGetDevCapsA" (id As Integer, ByRef lpCaps As JOYCAPS, uSize As Integer) As Integer
    Structure JOYCAPS
        Public wMid As Short
        Public wPid As Short
        ''' <summary>
        ''' A fixed 32-character buffer stored inline, matching the native device-name field.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Public szPname As String
        ''' <summary>
        ''' The unsigned native fields are held in signed Integer, so values above 2147483647 would
        ''' read as negative.
        ''' </summary>
        Public wXmin As Integer 'UINT
        Public wXmax As Integer 'UINT
        Public wYmin As Integer 'UINT
        Public wYmax As Integer 'UINT
        Public wZmin As Integer 'UINT
        Public wZmax As Integer 'UINT
        Public wButton As Integer 'UINT
        Public wPeriodMin As Integer 'UINT
        Public wPeriodMax As Integer 'UINT
        Public wRmin As Integer 'UINT
        Public wRmax As Integer 'UINT
        Public wUmin As Integer 'UINT
        Public wUmax As Integer 'UINT
        Public wVmin As Integer 'UINT
        Public wVmax As Integer 'UINT
        Public wCaps As Integer 'UINT
        Public wMaxAxes As Integer 'UINT
        Public wNumAxes As Integer 'UINT
        Public wMaxButtons As Integer 'UINT
        'NT 4.0 -- WINVER >= 0x0400
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Public szRegKey As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szOEMVxD As String
    End Structure

End Module
