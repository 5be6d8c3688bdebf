' Holds an empty NpcMovement class and four walk and run speed constants in PlayerMovement.
Imports SFML.System

Public Class NpcMovement

End Class

Public Class PlayerMovement
    Public Const MAX_WALK_SPEED_30FPS As Double = 3.6
    Public Const MAX_WALK_SPEED_60FPS As Double = 3.2

    Public Const MAX_RUN_SPEED_30FPS As Double = 4.7
    Public Const MAX_RUN_SPEED_60FPS As Double = 4.9

End Class
