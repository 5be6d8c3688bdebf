''' <summary>
''' Pairs a UInt16 sprite number with an SFML Graphics color.
''' </summary>
Public Structure Paperdoll
    Public sprite As UInt16
    Public color As SFML.Graphics.Color
End Structure
