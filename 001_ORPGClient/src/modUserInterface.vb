''' <summary>
''' Holds a shared UShort and one module-wide FriendSelectionPrompt, StrengthGame and SpinnerWheel
''' reference.
''' </summary>
Module modUserInterface

    Public uInterfaceInventory As UShort

    Public interfaceFriendSelectionPromptInstance As FriendSelectionPrompt

    Public interfaceStrengthGameInstance As StrengthGame

    Public interfaceSpinnerWheelInstance As SpinnerWheel
End Module
