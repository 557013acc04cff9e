' Declares three priority levels whose explicit integer values rise from Low 0 to High 2.
Namespace App.Levels
    Public Enum Priority
        Low = 0
        Medium = 1
        High = 2
    End Enum
End Namespace
