' Holds two shared colours, both opaque white with every channel at 255.
Imports SFML.Graphics

Module modColor

    Public dfColor As New Color(255, 255, 255, 255)
    Public TransparentColor As New Color(255, 255, 255, 255)
End Module
