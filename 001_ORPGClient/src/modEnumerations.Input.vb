Partial Module modEnumerations

    ''' <summary>
    ''' The mouse action passed to the windows' input handlers: modInput sends 1 on mouse-down, 2 on
    ''' mouse-up and 3 on a double click, and frmMainGame sends 4 for the wheel.
    ''' </summary>
    Public Enum InputTypes As Byte
        MouseDown = 1
        MouseUp = 2
        DoubleClick = 3
        MouseWheel = 4
    End Enum

    ''' <summary>
    ''' The same action codes under the names Input_Help and Input_ContentGuide use. Which button
    ''' went down is passed separately, so no caller sends STATUS_ON_RIGHT_MOUSEDOWN; it takes the
    ''' next free code.
    ''' </summary>
    Public Enum WindowsEventType
        STATUS_ON_MOUSEDOWN = 1
        STATUS_ON_MOUSEUP = 2
        STATUS_ON_RIGHT_MOUSEDOWN = 5
    End Enum

End Module
